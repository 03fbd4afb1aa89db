/*
 * Stores all text layout options as one AGL_DTFLAGS value. Each property packs its setting into a
 * bit field of that value or unpacks it again. The alignment properties use the two mask fields,
 * and FormatFlags maps NoClip and NoWrap onto the NOCLIP and WORDBREAK bits, with the NoWrap sense
 * inverted.
 */
namespace System.Drawing 
{
    using System;
    using System.Drawing;
    using System.Drawing.Drawing2D;

    public sealed class StringFormat : MarshalByRefObject, ICloneable, IDisposable
    {
		/// <summary>
		/// TOP and LEFT are 0, so the default is WORDBREAK | NOPREFIX (0x0810). That means near
		/// alignment on both axes with wrapping on.
		/// </summary>
		internal Microsoft.AGL.Drawing.AGL_DTFLAGS m_flags = 	Microsoft.AGL.Drawing.AGL_DTFLAGS.TOP | 
																Microsoft.AGL.Drawing.AGL_DTFLAGS.LEFT | 
																Microsoft.AGL.Drawing.AGL_DTFLAGS.WORDBREAK |
																Microsoft.AGL.Drawing.AGL_DTFLAGS.NOPREFIX;
		
		/// <include file='doc\StringFormat.uex' path='docs/doc[@for="StringFormat.StringFormat"]/*' />
        public StringFormat ()
        {

        }

		/// <include file='doc\StringFormat.uex' path='docs/doc[@for="StringFormat.StringFormat1"]/*' />
		public StringFormat(StringFormat format) {
			// Only the flags are copied, which is all the state this type holds.
			this.m_flags = format.m_flags;
		}

        /// <include file='doc\StringFormat.uex' path='docs/doc[@for="StringFormat.StringFormat2"]/*' />
        public StringFormat(StringFormatFlags options) : this() 
        {
			// This goes through the setter, so any option other than NoClip or NoWrap throws.
			FormatFlags = options;
	    }

		/// <include file='doc\StringFormat.uex' path='docs/doc[@for="StringFormat.Clone"]/*' />
		public object Clone() {
			return new StringFormat(this);
		}

		/// <include file='doc\StringFormat.uex' path='docs/doc[@for="StringFormat.Dispose"]/*' />
		public void Dispose() {
		}

		/// <include file='doc\StringFormat.uex' path='docs/doc[@for="StringFormat.LineAlignment"]/*' />
		public StringAlignment LineAlignment {
			get {
				// Bits 2–3 are shifted down to an alignment value: VCENTER (0x4) gives 1, which is
				// Center, and BOTTOM (0x8) gives 2, which is Far.
				return (StringAlignment)(((int)m_flags & ((int)Microsoft.AGL.Drawing.AGL_DTFLAGS.VERTMASK)) >> 2);
			}
			set {
				if (value < StringAlignment.Near || value > StringAlignment.Far) {
					throw new ArgumentException();
				}
				// The vertical bits are cleared before the shifted value is ORed in. For example,
				// Far (2) << 2 gives 8, which is BOTTOM.
				m_flags = (Microsoft.AGL.Drawing.AGL_DTFLAGS)((int)(m_flags & ~Microsoft.AGL.Drawing.AGL_DTFLAGS.VERTMASK) | ((int)value << 2));
				// DT_SINGLELINE is required if !DT_TOP
				if (value != StringAlignment.Near) {
					m_flags |= Microsoft.AGL.Drawing.AGL_DTFLAGS.SINGLELINE;
				} else {
					m_flags &= ~Microsoft.AGL.Drawing.AGL_DTFLAGS.SINGLELINE;
				}
			}
		}

		/// <include file='doc\StringFormat.uex' path='docs/doc[@for="StringFormat.Alignment"]/*' />
		public StringAlignment Alignment {
			get {
				// Bits 0–1 map directly: CENTER (1) is Center and RIGHT (2) is Far.
				return (StringAlignment)((int)m_flags & ((int)Microsoft.AGL.Drawing.AGL_DTFLAGS.LINEMASK));
			}
			set {
				if (value < StringAlignment.Near || value > StringAlignment.Far) {
					throw new ArgumentException();
				}
				// The old horizontal bits are cleared first, so the new value replaces them
				// instead of combining with them.
				m_flags = (Microsoft.AGL.Drawing.AGL_DTFLAGS)((int)(m_flags & ~Microsoft.AGL.Drawing.AGL_DTFLAGS.LINEMASK) | (int)value);
			}
		}

		/// <include file='doc\StringFormat.uex' path='docs/doc[@for="StringFormat.FormatFlags"]/*' />
		public StringFormatFlags FormatFlags {
			get {
				// WORDBREAK means wrapping, so NoWrap is reported only when WORDBREAK is clear. No
				// other StringFormatFlags are ever returned.
				StringFormatFlags ret = StringFormatFlags.NoWrap;
				if ((m_flags & Microsoft.AGL.Drawing.AGL_DTFLAGS.NOCLIP) != 0) {
					ret |= StringFormatFlags.NoClip;
				}
				if ((m_flags & Microsoft.AGL.Drawing.AGL_DTFLAGS.WORDBREAK) != 0) {
					ret &= ~StringFormatFlags.NoWrap;
				}
	        
				return ret;
			}
			set {
				// Only NoClip and NoWrap are accepted, and any other bit throws ArgumentException.
				if ((value & ~(StringFormatFlags.NoClip | StringFormatFlags.NoWrap)) != 0)
					throw new ArgumentException();
				
				// Both bits are cleared first, so the setter fully replaces them. For example, a
				// value of 0 leaves WORDBREAK on and NOCLIP off.
				m_flags &= ~(Microsoft.AGL.Drawing.AGL_DTFLAGS.NOCLIP | Microsoft.AGL.Drawing.AGL_DTFLAGS.WORDBREAK);
				if ((value & StringFormatFlags.NoClip) != 0) {
					m_flags |= Microsoft.AGL.Drawing.AGL_DTFLAGS.NOCLIP;
				}
				if ((value & StringFormatFlags.NoWrap) == 0) {
					m_flags |= Microsoft.AGL.Drawing.AGL_DTFLAGS.WORDBREAK;
				}
			}
		}
	}
}
