namespace System.Drawing {
	using System;
	using Microsoft.AGL.Common;
	using Microsoft.AGL.Drawing;
	using System.Reflection;

// ----------------- statics used for LogFont interop with Microsoft.WindowsCE.Forms.LogFont -------------------------

	public sealed class Font : MarshalByRefObject, IDisposable, ICloneable {
		/// <summary>
		/// Native text handle owned by this Font. Dispose destroys it once and zeroes it.
		/// </summary>
		internal IntPtr			m_htx;
		internal static Type typeLogFont; 
		internal static MethodInfo methodLogFont; 

		// Common init function used by constructors
		internal void _Init(string name, int emSize, FontStyle style) {
			// Sizes are whole units: emSize 10.9 becomes 10, and Size later reports 10.
			PAL_ERROR pe = TL.Create(name, (int)emSize, style, out m_htx);
			MISC.HandleAr(pe);
		}

		public Font(FontFamily family, float emSize, FontStyle style) {
			_Init(family.m_strName, (int)emSize, style);
		}

		public Font(string name, float emSize, FontStyle style) {
			_Init(name, (int)emSize, style);
		}

		/// <include file='doc\Font.uex' path='docs/doc[@for="Font.Clone"]/*' />
		/// <devdoc>
		///    <para>
		///       Creates an exact copy of this <see cref='System.Drawing.Font'/>.
		///    </para>
		/// </devdoc>
		public object Clone() {
			// The copy shares m_htx after CreateRef takes a further native reference. The copy
			// therefore compares Equal to the original, and each instance calls Destroy on that
			// handle once.
			PAL_ERROR pe = TL.CreateRef(m_htx);
			MISC.HandleAr(pe);

			return new Font(m_htx);
		}


		/// <include file='doc\Font.uex' path='docs/doc[@for="Font.FromHfont"]/*' />
		/// <devdoc>
		///    <para>
		///       Creates a <see cref='System.Drawing.Font'/> from the specified Windows handle to a
		///       font.
		///    </para>
		/// </devdoc>
		public static Font FromHfont(IntPtr hfont) {
			PAL_ERROR pe;
			IntPtr htx;

			pe = TL.CreateFromHfont(hfont, out htx);
			MISC.HandleAr(pe);

			return new Font(htx);
		}

		/// <include file='doc\Font.uex' path='docs/doc[@for="Font.ToHfont"]/*' />
		/// <devdoc>
		///    <para>
		///       Creates a handle to this <see cref='System.Drawing.Font'/>.
		///    </para>
		/// </devdoc>
		public IntPtr ToHfont() {
			PAL_ERROR pe;
			IntPtr hfont;

			pe = TL.GetHfont(m_htx, out hfont);
			MISC.HandleAr(pe);

			return hfont;
		}

		/// <include file='doc\Font.uex' path='docs/doc[@for="Font.FromLogFont"]/*' />
		/// <devdoc>
		///    <para>
		///       Creates a <see cref='System.Drawing.Font'/> from the specified Windows
		///       size and style for the Font.
		///    </para>
		/// </devdoc>
		public static Font FromLogFont(object o) {
			Assembly assem;

			// We need to use reflection so we don't take a dependency on System.WindowsCE.Forms.
			// If we didn't do this, we'd cause a circular reference to System.Drawing since
			// System.WindowsCE.Forms references System.Drawing.
			if (typeLogFont == null || methodLogFont == null) {
				// The type and method are looked up once and cached in statics. Assembly.GetType
				// returns null when the type is missing, and GetMethod would then throw a
				// NullReferenceException.
				if (typeLogFont == null) {
					assem = Assembly.Load("Microsoft.WindowsCE.Forms");
					typeLogFont = assem.GetType("Microsoft.WindowsCE.Forms.LogFont");
				}
				methodLogFont = typeLogFont.GetMethod("HtxFromLogFont", BindingFlags.NonPublic | BindingFlags.Static);
			}
			// The method is static, so the target passed to Invoke is ignored. The argument is
			// handed through unchecked.
			IntPtr htx = (IntPtr)methodLogFont.Invoke(typeLogFont, new object[]{o});

			return new Font(htx);
		}

		// internal only
		internal Font(IntPtr htx) {
			// Takes ownership of the handle: disposing this Font destroys it.
			this.m_htx = htx;
		}

		~Font() {
			// Perform cleanup - only GC thread
			Dispose(false);
		}

		/// <include file='doc\Font.uex' path='docs/doc[@for="Font.Size"]/*' />
		/// <devdoc>
		///    <para>
		///       Gets the size, in points, of this <see cref='System.Drawing.Font'/>.
		///    </para>
		/// </devdoc>
		public float Size {
		    get {
				PAL_ERROR pe;
				int em;
				pe = TL.GetSize(m_htx, out em);
				MISC.HandleAr(pe);
				// The native size is an integer, so Size never has a fractional part.
				return em;
		    }
		}

		/// <include file='doc\Font.uex' path='docs/doc[@for="Font.Name"]/*' />
		/// <devdoc>
		///    <para>
		///       Gets the face name of this <see cref='System.Drawing.Font'/>.
		///    </para>
		/// </devdoc>
		public string Name {
		    get {
				PAL_ERROR pe;
				int 	charCount = 0;
				char[]	face = null;
				string 	name = null;

				// Get name's length
				pe = TL.GetName(m_htx, null, ref charCount);
				// The first GetName call passes a null buffer only to learn the character count.
				// The second fills a buffer of that size.
				if (pe >= 0) {
					// Including null
					face = new char[charCount];
					pe = TL.GetName(m_htx, face, ref charCount);
					if (pe >= 0) {
						name = new string(face);
					}
				}

				// Reports whichever of the two calls failed; name is still null at that point.
				MISC.HandleAr(pe);
				return name;
		    }
		}

		/// <include file='doc\Font.uex' path='docs/doc[@for="Font.Style"]/*' />
		/// <devdoc>
		///    <para>
		///       Gets style information for this <see cref='System.Drawing.Font'/>.
		///    </para>
		/// </devdoc>
		public FontStyle Style {
			get {
				PAL_ERROR pe;
				FontStyle style;

				pe = TL.GetStyle(m_htx, out style);
				MISC.HandleAr(pe);
				
				return style;
			}
   	}
   
	    public void Dispose() {
	        Dispose(true);
	        GC.SuppressFinalize(this);
	    }
	
	    private void Dispose(bool disposing) {
	        // Perform cleanup - can be called by GC thread
	        // or from user code.
	        if (m_htx != IntPtr.Zero) {
				TL.Destroy(m_htx);
				m_htx = IntPtr.Zero;
			}
	    }
 
	    /// <include file='doc\Font.uex' path='docs/doc[@for="Font.Equals"]/*' />
	    public override bool Equals(object obj) {
	        if (obj is Font) {
	            Font font = (Font)obj;
	
	            // Equality is by handle identity. Two fonts built separately with the same name,
	            // size and style are not equal unless one was cloned from the other.
	            return (m_htx == font.m_htx);
	        }
	        return false;
	    }

	    /// <include file='doc\Font.uex' path='docs/doc[@for="Font.GetHashCode"]/*' />
	    public override int GetHashCode() {
	        // Hashes the handle value, consistent with Equals.
	        return m_htx.ToInt32();
	    }
	}
}
