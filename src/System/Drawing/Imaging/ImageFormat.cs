namespace System.Drawing.Imaging {
	/// <include file='doc\ImageFormat.uex' path='docs/doc[@for="ImageFormat"]/*' />
	public sealed class ImageFormat {
		/// <summary>
		/// Native format code. The values are not contiguous; there is no 2.
		/// </summary>
		internal Microsoft.AGL.Drawing.AGL_IMAGEFORMAT m_imgfmt;		
		internal ImageFormat(Microsoft.AGL.Drawing.AGL_IMAGEFORMAT imgfmt) {
			m_imgfmt = imgfmt;
		}

		/// <include file='doc\ImageFormat.uex' path='docs/doc[@for="ImageFormat.Bmp"]/*' />
		/// <devdoc>
		///    <para>Specifies a BMP image format.</para>
		/// </devdoc>
		public static ImageFormat Bmp {
			get {
				// Every access returns a new instance, so two results compare unequal by
				// reference. Compare m_imgfmt instead.
				return new ImageFormat(Microsoft.AGL.Drawing.AGL_IMAGEFORMAT.BMP);
			}
		}

		/// <include file='doc\ImageFormat.uex' path='docs/doc[@for="ImageFormat.Gif"]/*' />
		/// <devdoc>
		///    <para>Specifies a GIF image format.</para>
		/// </devdoc>
		public static ImageFormat Gif {
			get {
				return new ImageFormat(Microsoft.AGL.Drawing.AGL_IMAGEFORMAT.GIF);
			}
		}

		/// <include file='doc\ImageFormat.uex' path='docs/doc[@for="ImageFormat.Png"]/*' />
		/// <devdoc>
		///    <para>Specifies a PNG image format.</para>
		/// </devdoc>
		public static ImageFormat Png {
			get {
				return new ImageFormat(Microsoft.AGL.Drawing.AGL_IMAGEFORMAT.PNG);
			}
		}

		/// <include file='doc\ImageFormat.uex' path='docs/doc[@for="ImageFormat.Jpeg"]/*' />
		/// <devdoc>
		///    <para>Specifies a JPEG image format.</para>
		/// </devdoc>
		public static ImageFormat Jpeg {
			get {
				return new ImageFormat(Microsoft.AGL.Drawing.AGL_IMAGEFORMAT.JPEG);
			}
		}
	}
}
