/*
 * Flag and selector values passed across the drawing interop layer.
 */
namespace Microsoft.AGL.Drawing {
	internal enum AGL_BLT : int {
		COPY		= 0,
		TRANSPARENT	= 1,
	}

	/// <summary>
	/// TOP and LEFT are 0, so they mean only that the other bits are absent. LINEMASK covers CENTER
	/// and RIGHT (bits 0–1), and VERTMASK covers VCENTER and BOTTOM (bits 2–3).
	/// </summary>
	internal enum AGL_DTFLAGS : int {
		TOP				= 0x0000,
		LEFT			= 0x0000,
		CENTER			= 0x0001,
		RIGHT			= 0x0002,
		VCENTER			= 0x0004,
		BOTTOM			= 0x0008,
		WORDBREAK		= 0x0010,
		SINGLELINE		= 0x0020,
		EXPANDTABS		= 0x0040,
		TABSTOP			= 0x0080,
		NOCLIP			= 0x0100,
		EXTERNALLEADING	= 0x0200,
		CALCRECT		= 0x0400,
		NOPREFIX		= 0x0800,
		INTERNAL		= 0x1000,
		LINEMASK		= 0x0003,
		VERTMASK		= 0x000C,
	}

	internal enum AGL_IMAGEFORMAT : int {
		BMP		= 0,
		PNG		= 1,
		JPEG	= 3,
		GIF		= 4,
	}

	internal enum AGL_RBOP : int {
		rbopIntersect	= 1,
		rbopUnion		= 2,
		rbopXor			= 3,
		rbopDiff		= 4,
	}

	internal enum BRT : int {
		BRT_SOLID	= 0,
		BRT_PATTERN	= 1,
	}
}
