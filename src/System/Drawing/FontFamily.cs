namespace System.Drawing {
	using System;
	using Microsoft.AGL.Common;
	using Microsoft.AGL.Drawing;

	public sealed class FontFamily : MarshalByRefObject, IDisposable {
		internal string m_strName; // The name of this font.

		/// <include file='doc\FontFamily.uex' path='docs/doc[@for="FontFamily.GenericSansSerif"]/*' />
		public static FontFamily GenericSansSerif {
			get {
				// Each access queries the native layer and returns a new instance. The numbers
				// select the default font kinds named in the inline comments.
				return new FontFamily(1/*TypeDefaults.FONT_TYPE_SANSERIF*/);
			}
		}

		/// <include file='doc\FontFamily.uex' path='docs/doc[@for="FontFamily.GenericSerif"]/*' />
		public static FontFamily GenericSerif {
			get {
				return new FontFamily(2/*TypeDefaults.FONT_TYPE_SERIF*/);
			}
		}

		/// <include file='doc\FontFamily.uex' path='docs/doc[@for="FontFamily.GenericMonospace"]/*' />
		public static FontFamily GenericMonospace {
			get {
				return new FontFamily(0/*TypeDefaults.FONT_TYPE_FIXED*/);
			}
		}

		private FontFamily(int i) {
			PAL_ERROR pe;
			int 	charCount = 0;

			// Get name's length
			pe = TL.GetDefaultFontName(i, null, ref charCount);
			// Same two-call pattern as Font.Name: the first call only obtains the length.
			if (pe >= 0)
			{
				// Including null
				char[] name = new char[charCount];
				
				pe = TL.GetDefaultFontName(i, name, ref charCount);
				if (pe >= 0)
					m_strName = new string(name);
				
			}
			
			MISC.HandleAr(pe);
		}

		// internal only
		internal FontFamily(string strName) {
			// The name is stored unchecked; no native font is looked up here.
			this.m_strName = strName;
		}

		/// <include file='doc\FontFamily.uex' path='docs/doc[@for="FontFamily.Name"]/*' />
		public string Name {
			get {
				// The family holds only a name, which is why Dispose has nothing to release.
				return m_strName;
			}
		}

		/// <include file='doc\FontFamily.uex' path='docs/doc[@for="FontFamily.Dispose"]/*' />
		public void Dispose() {
		}
	}
}
