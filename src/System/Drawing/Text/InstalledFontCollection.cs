/*
 * Builds the list of installed font families from a TL enumeration. For each index it asks for the
 * name length, fills a buffer of that size and stores a FontFamily in the inherited m_rgff array.
 * It then sorts the array by name in ordinal order and releases the enumeration; the final status
 * goes to MISC.HandleAr.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using Microsoft.AGL.Drawing;
using Microsoft.AGL.Common;

namespace System.Drawing.Text
{
/* Interior of InstalledFontCollection
 * This corresponds to System.Drawing.Text.InstalledFontCollection
 */
    public sealed class InstalledFontCollection : FontCollection
    {
#region Constructor
        public InstalledFontCollection()
        {
            PAL_ERROR    palerr;
            Int32            cEnumerations;
            IntPtr            vhEnumerations;

            palerr = TL.CreateEnumeration(out cEnumerations, out vhEnumerations);
            if (palerr >= 0)
            {
                m_rgff = new FontFamily[cEnumerations];
                Int32 len = 0;
                for (Int32 i = 0; i < cEnumerations; i++)
                {
                    // The first call, with a null buffer, puts the needed length in len, and the
                    // second fills a buffer of that size. len carries over from one family to the
                    // next.
                    palerr = TL.GetFamilyName(vhEnumerations, i, null, ref len);
                    if (palerr >= 0)
                    {
                        Char[] buf = new Char[len];
                        palerr = TL.GetFamilyName(vhEnumerations, i, buf, ref len);

                        // A family whose name cannot be read leaves its array slot null.
                        if (palerr >= 0)
                            m_rgff[i] = new FontFamily(new String(buf));
                    }
                }
                // palerr here holds only the status of the last family's calls, so the sort runs
                // when that family succeeded.
                if (palerr >= 0)
                    Array.Sort(m_rgff, 0, m_rgff.Length, new FontFamilyComparer());
                // The enumeration is destroyed only on the path where it was created; the failure
                // path has nothing to free.
                TL.DestroyEnumeration(vhEnumerations);
            }

            MISC.HandleAr(palerr);
        }
        
        private class FontFamilyComparer : System.Collections.IComparer
        {
            #region IComparer Members
            Int32 System.Collections.IComparer.Compare(object a, object b)
            {

                // Ordinal order puts uppercase first: "Tahoma" sorts before "arial". Null entries
                // sort before all names.
                return String.Compare(((FontFamily)a)?.Name, ((FontFamily)b)?.Name,
                StringComparison.Ordinal);
            }
            #endregion
        }
#endregion
    }
}
