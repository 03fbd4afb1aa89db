/*
 * Defines plain value structures passed to the native drawing layer: BRO bundles a brush type,
 * color and bitmap handle, and AGL_BITMAPDATA describes a locked bitmap's size, stride, pixel
 * format and pointers.
 */
#region Using directives

using System;
using System.IO;    // Stream
using System.Drawing.Imaging;   // for ImageFormat

using Microsoft.AGL.Common;

#endregion

namespace Microsoft.AGL.Drawing
{
	#region Trivial structures

	// BRO
	internal struct BRO
	{
		// constructor
		internal BRO (BRT brt, CLR clr, IntPtr howBmp)
		{
			m_brtThis = brt;
			m_clr = clr;
			m_howBmp = howBmp;
		}

		// data
		internal BRT m_brtThis;
		internal CLR m_clr;
		internal IntPtr m_howBmp;
	};

	// AGL_BITMAPDATA
	internal struct AGL_BITMAPDATA
	{
		/// <summary>
		/// Starts with zero size, stride and pointers, keeping only the requested format and lock
		/// mode for the lock call to fill in.
		/// </summary>
		internal AGL_BITMAPDATA (PixelFormat pixfmt, ImageLockMode flags)
		{
			m_cx = 0;
			m_cy = 0;
			m_nStride = 0;
			m_pixfmt = pixfmt;
			m_pScan0 = IntPtr.Zero;
			m_phbmp = IntPtr.Zero;
			m_flags = flags;
		}

		// data
		internal int m_cx, m_cy, m_nStride;
		internal PixelFormat m_pixfmt;
		internal IntPtr m_pScan0, m_phbmp;
		internal ImageLockMode m_flags;
	};

	#endregion
}
