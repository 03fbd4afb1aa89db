/*
 * Holds a native GL icon handle, m_hicn, together with its width and height, which are read from
 * GL.GetIconInfo only when the icon is created. Icons come from a stream copied into a
 * MemoryStream, from an existing handle through FromHandle, or from Clone, which duplicates the
 * native icon. Every Icon destroys its own handle in Dispose or the finalizer. Creation keeps a
 * handle only after both the load and the size query succeed.
 */
using Microsoft.AGL.Common;
using System;
using System.Drawing.Drawing2D;
using System.IO;
using Microsoft.AGL.Drawing;
using System.Drawing.Imaging;

namespace System.Drawing
{
/* Interior of Icon
 * This corresponds to System.Drawing.Icon
 */
    public sealed class Icon : MarshalByRefObject, IDisposable, ICloneable
    {
        internal IntPtr m_hicn;
        internal Int32 m_cx;
        internal Int32 m_cy;

#region Private Methods

        /// <summary>
        /// GetBuffer can return a buffer longer than the data, so the byte count comes from Length.
        /// width and height go to GL.LoadIconFromMemory (the one-argument constructor passes 0, 0)
        /// and are then reused as out parameters for the size GL.GetIconInfo reports.
        /// </summary>
        private void _InitFromMemoryStream(MemoryStream mstream, Int32 width, Int32 height)
        {
            PAL_ERROR palerr;
            Byte[] bits = mstream.GetBuffer();
            Int32 cBits = (Int32)mstream.Length;
            IntPtr how;

            palerr = GL.LoadIconFromMemory(bits, cBits, width, height, out how);

            if (palerr >= 0)
            {
                palerr = GL.GetIconInfo(how, out width, out height);
                if (palerr >= 0)
                {
                    // The handle is stored only when both calls succeed; else it is destroyed.
                    this.m_hicn = how;
                    this.m_cx = width;
                    this.m_cy = height;
                }
                else
                    GL.DestroyIcon(how);
            }
            // The status of whichever GL call ran last reaches MISC.HandleAr, so a failed load or
            // a failed size query is reported here.
            MISC.HandleAr(palerr);
        }
 
#endregion

#region Public Methods
        //
        // Constructors
        //
        internal Icon()
        {
        }
        public Icon(System.IO.Stream stream) 
        {
            _InitFromMemoryStream(MISC.CreateMemoryStream(stream), 0, 0);
        }

        public Icon(System.IO.Stream stream, Int32 width, Int32 height)
        {
            _InitFromMemoryStream(MISC.CreateMemoryStream(stream), width, height);
        }

        //
        // Take an HANDLE, and create an Icon
        // 
        public static Icon FromHandle(IntPtr handle)
        {
            PAL_ERROR palerr;
            IntPtr hicn;
            Int32 cx, cy;
            // icon stays null unless both GL calls succeed; a handle made without its size is
            // destroyed.
            Icon icon = null;


            // The GL icon made from handle belongs to the returned Icon and is destroyed by that
            // Icon's Dispose.
            palerr = GL.CreateIconFromHicon(handle, out hicn);
            if (palerr >= 0)
            {
                palerr = GL.GetIconInfo(hicn, out cx, out cy);
                if (palerr >= 0)
                {
                    icon = new Icon();
                    icon.m_hicn = hicn;
                    icon.m_cx = cx;
                    icon.m_cy = cy;
                }
                else
                    GL.DestroyIcon(hicn);
            }
            MISC.HandleAr(palerr);
            return icon;
        }

#endregion
#region IDisposable members
        public void Dispose()
        {
            Dispose(true);
            System.GC.SuppressFinalize(this);
        }
        /// <summary>
        /// There is no ownership flag as in Graphics, so each Icon destroys its handle. Zeroing
        /// m_hicn makes a second Dispose do nothing.
        /// </summary>
        private void Dispose(Boolean fDisposing)
        {
            if (m_hicn != IntPtr.Zero)
            {
                GL.DestroyIcon(m_hicn);
                m_hicn = IntPtr.Zero;
            }
        }

        ~Icon()
        {
            Dispose(false);
        }
#endregion

#region Properties
        //
        // Get the various things about the icon
        //
        public IntPtr Handle
        {
            // Gets the value through GL.GetHicon from m_hicn instead of returning m_hicn itself.
            get
            {
                IntPtr            h;
                MISC.HandleAr(GL.GetHicon(m_hicn, out h));
                return h;
            }
        }

        public Int32 Width
        {
            get { return m_cx; }
        }

        public Int32 Height
        {
            get { return m_cy; }
        }
#endregion
#region ICloneable interface
        /// <summary>
        /// GL.CloneIcon gives the clone a native handle of its own, so it can be disposed
        /// separately. The cached size is copied, not queried again.
        /// </summary>
        public object Clone()
        {
            PAL_ERROR palerr;
            IntPtr hicn;
        
            palerr = GL.CloneIcon(m_hicn, out hicn);
            MISC.HandleAr(palerr);
            Icon icon = new Icon();
            icon.m_hicn = hicn;
            icon.m_cx = this.m_cx;
            icon.m_cy = this.m_cy;
            return icon;
        }
#endregion
    }
}
