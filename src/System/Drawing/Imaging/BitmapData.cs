/*
 * Exposes the fields of an AGL_BITMAPDATA struct as read-only properties. The constructor passes
 * only the pixel format and lock mode to the struct's constructor, and every getter reads the
 * struct's fields again on each call.
 */
namespace System.Drawing.Imaging {
	using System;	

	/// <include file='doc\BitmapData.uex' path='docs/doc[@for="BitmapData"]/*' />
	public sealed class BitmapData {
		/// <summary>
		/// This is a field, not a property, so the struct's members can be assigned in place rather
		/// than on a returned copy.
		/// </summary>
		internal Microsoft.AGL.Drawing.AGL_BITMAPDATA m_bmpdata;

		internal BitmapData(PixelFormat pixfmt, ImageLockMode flags) {
			m_bmpdata = new Microsoft.AGL.Drawing.AGL_BITMAPDATA(pixfmt, flags);
		}

		/// <include file='doc\BitmapData.uex' path='docs/doc[@for="BitmapData.Height"]/*' />
		public int Height {
			get{return m_bmpdata.m_cy;}
		}

		/// <include file='doc\BitmapData.uex' path='docs/doc[@for="BitmapData.Width"]/*' />
		public int Width {
			get{return m_bmpdata.m_cx;}
		}

		/// <include file='doc\BitmapData.uex' path='docs/doc[@for="BitmapData.Stride"]/*' />
		public int Stride {
			get{return m_bmpdata.m_nStride;}
		}

		/// <include file='doc\BitmapData.uex' path='docs/doc[@for="BitmapData.Scan0"]/*' />
		public IntPtr Scan0 {
			get{return m_bmpdata.m_pScan0;}
		}

		/// <include file='doc\BitmapData.uex' path='docs/doc[@for="BitmapData.PixelFormat"]/*' />
		public PixelFormat PixelFormat {
			get {return m_bmpdata.m_pixfmt;}
		}
	};
}
