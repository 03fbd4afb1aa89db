using System;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using System.Runtime.InteropServices;

using Microsoft.AGL.Common;

namespace Microsoft.AGL.Drawing {
/// <summary>
/// Bindings into the native AGL library. No call throws on failure. Each returns a PAL_ERROR, and
/// an out value can be used only when that code reports success. Array and string arguments travel
/// with a separate count (cpts, cpt, cch, cbBuf). The native side reads that count, so it must not
/// exceed the length of the managed array or string. A How goes back through Destroy and an AGL
/// icon through DestroyIcon. GetClip hands back a new region through its out parameter, while
/// SetClip and FillRegion take a region the caller already holds. LockBits and UnlockBits take the
/// same AGL_BITMAPDATA by reference and bracket direct access to a How's bits.
/// </summary>
internal static class GL {
	/*----------------------------------------------------------------------------
		%%Function: GL.Create

		Create an in-memory away-grid-land How.
	----------------------------------------------------------------------------*/
	[DllImport("AGL", EntryPoint = "@80")]
	public static extern PAL_ERROR Create(int cx, int cy, out IntPtr howNew);

	/*----------------------------------------------------------------------------
		%%Function: GL.CreateFromHdc

		Create a How out of an existing GDI hdc.
	----------------------------------------------------------------------------*/
	[DllImport("AGL", EntryPoint = "@81")]
	public static extern PAL_ERROR CreateFromHdc(IntPtr hdc, out IntPtr howNew);

	/*----------------------------------------------------------------------------
		%%Function: GL.GetHdc

		Retrieve a GDI hdc from a How.  This hdc will represent the exact same
		pixels.
	----------------------------------------------------------------------------*/
	[DllImport("AGL", EntryPoint = "@82")]
	public static extern PAL_ERROR GetHdc(IntPtr howThis, out IntPtr hdc);

	/*----------------------------------------------------------------------------
		%%Function: GL.ReleaseHdc

		Call this to release the GDI hdc retrieved with GetHdc().  Don't forget
		to call it!  AGL can do a few optimization to piggy-back on the efforts
		of GDI if this fct is called, so it can be worth it.
	----------------------------------------------------------------------------*/
	[DllImport("AGL", EntryPoint = "@83")]
	public static extern PAL_ERROR ReleaseHdc(IntPtr howThis, IntPtr hdc);
	
	/*----------------------------------------------------------------------------
		%%Function: GL.LoadBitmapFromMemory

		Load a bitmap from a memory buffer.
	----------------------------------------------------------------------------*/
	[DllImport("AGL", EntryPoint = "@84")]
	public static extern PAL_ERROR LoadBitmapFromMemory(byte[] pbBuf, int cbBuf,
			out IntPtr howNew);

	/*----------------------------------------------------------------------------
		%%Function: GL.LoadIconFromMemory

		Load an icon from a memory buffer.
	----------------------------------------------------------------------------*/
	[DllImport("AGL", EntryPoint = "@85")]
	public static extern PAL_ERROR LoadIconFromMemory(byte[] pbBuf, int cbBuf,
			int cx, int cy, out IntPtr hicnNew);
			
	/*----------------------------------------------------------------------------
		%%Function: GL.CreateIconFromHicon

		create an AGL icon from a an hIcon.
	----------------------------------------------------------------------------*/
	[DllImport("AGL", EntryPoint = "@86")]
	public static extern PAL_ERROR CreateIconFromHicon(IntPtr hicon,
		out IntPtr hicnNew);
	
	/*----------------------------------------------------------------------------
		%%Function: GL.GetHicon
		
		Get the equivalent hIcon for an Icon
	----------------------------------------------------------------------------*/
	[DllImport("AGL", EntryPoint = "@87")]
	public static extern PAL_ERROR GetHicon(IntPtr hicnSrc, out IntPtr hicon);

	/*----------------------------------------------------------------------------
		%%Function: GL.CloneIcon

		Clone an Icon
	----------------------------------------------------------------------------*/
	[DllImport("AGL", EntryPoint = "@88")]
	public static extern PAL_ERROR CloneIcon(IntPtr hicnSrc, out IntPtr hicnNew);

	/*----------------------------------------------------------------------------
		%%Function: GL.Destroy

		Destroy an away-grid-land How.

		Note: this will first deselect any Dib or Dda in use.
	----------------------------------------------------------------------------*/
	[DllImport("AGL", EntryPoint = "@89")]
	public static extern PAL_ERROR Destroy(IntPtr howThis);
	
	/*----------------------------------------------------------------------------
		%%Function: GL.DestroyIcon

		Destroy the specified AGL icon and all underlying memory.
	----------------------------------------------------------------------------*/
	[DllImport("AGL", EntryPoint = "@90")]
	public static extern PAL_ERROR DestroyIcon(IntPtr hicnThis);

	/*----------------------------------------------------------------------------
		%%Function: GL.GetPixel

		Read the color of one pixel.
	----------------------------------------------------------------------------*/
	[DllImport("AGL", EntryPoint = "@91")]
	public static extern PAL_ERROR GetPixel(IntPtr howThis, int x, int y, out int cv);

	/*----------------------------------------------------------------------------
		%%Function: GL.SetPixel

		Set the color of one pixel.
	----------------------------------------------------------------------------*/
	[DllImport("AGL", EntryPoint = "@92")]
	public static extern PAL_ERROR SetPixel(IntPtr howThis, int x, int y,
			ref CLR clr);

	/*----------------------------------------------------------------------------
		%%Function: GL.Line

		Draw a line.
	----------------------------------------------------------------------------*/
	[DllImport("AGL", EntryPoint = "@93")]
	public static extern PAL_ERROR Line(
			IntPtr howThis,
			int xStart,
			int yStart,
			int xEnd,
			int yEnd,
			ref CLR clr,
			int cxPen,
			DashStyle psPen);

	/*----------------------------------------------------------------------------
		%%Function: GL.Lines

		Draw a polyline (i.e. a series of connected straight line segments).

		Note: this is a special, restricted version of FramePoly().
	----------------------------------------------------------------------------*/
	[DllImport("AGL", EntryPoint = "@94")]
	public static extern PAL_ERROR Lines(IntPtr howThis, Point[] rgpt, int cpts,
			ref CLR clr, int cxPen, DashStyle psPen);

	/*----------------------------------------------------------------------------
		%%Function: GL.FrameRect

		Construct a frame from a rectangle.
	----------------------------------------------------------------------------*/
	[DllImport("AGL", EntryPoint = "@95")]
	public static extern PAL_ERROR FrameRect(IntPtr howThis, ref RC rcFrame,
			ref CLR clr, int cxPen, DashStyle psPen);

	/*----------------------------------------------------------------------------
		%%Function: GL.FramePoly

		Construct a frame from an array of points.
	----------------------------------------------------------------------------*/
	[DllImport("AGL", EntryPoint = "@96")]
	public static extern PAL_ERROR FramePoly(IntPtr howThis, Point[] rgpt,
			int cpt, ref CLR clr, int cxPen, DashStyle psPen);

	/*----------------------------------------------------------------------------
		%%Function: GL.FrameEllipse

		Construct an ellipse from a rectangle.
	----------------------------------------------------------------------------*/
	[DllImport("AGL", EntryPoint = "@97")]
	public static extern PAL_ERROR FrameEllipse(IntPtr howThis, ref RC rcFrame,
			ref CLR clr, int cxPen, DashStyle psPen);

	/*----------------------------------------------------------------------------
		%%Function: GL.FillRect

		Fill a rectangle.
	----------------------------------------------------------------------------*/
	[DllImport("AGL", EntryPoint = "@98")]
	public static extern PAL_ERROR FillRect(IntPtr howThis, ref RC rcFill,
			ref BRO bro);

	/*----------------------------------------------------------------------------
		%%Function: GL.FillPoly

		Fill a poly region.

		Note: this is a special, restricted version of FramePoly().  THe region
		will automatically be closed.
	----------------------------------------------------------------------------*/
	[DllImport("AGL", EntryPoint = "@99")]
	public static extern PAL_ERROR FillPoly(IntPtr howThis, Point[] rgpt,
			int cpt, ref BRO bro);

	/*----------------------------------------------------------------------------
		%%Function: GL.FillEllipse

		Fill an ellipse.
	----------------------------------------------------------------------------*/
	[DllImport("AGL", EntryPoint = "@100")]
	public static extern PAL_ERROR FillEllipse(IntPtr howThis, ref RC rcFill,
			ref BRO bro);

	/*----------------------------------------------------------------------------
		%%Function: GL.FillRegion

		Fill a region.
	----------------------------------------------------------------------------*/
	[DllImport("AGL", EntryPoint = "@101")]
	public static extern PAL_ERROR FillRegion(IntPtr howThis, IntPtr hrnFill,
			ref BRO bro);
			
	/*----------------------------------------------------------------------------
		%%Function: GL.Text

		Draw text using (clrFore, clrBack).
	----------------------------------------------------------------------------*/
	[DllImport("AGL", EntryPoint = "@102")]
	public static extern PAL_ERROR Text(IntPtr howThis, IntPtr htxFont,
			string /* WCH[] */ rgwch, int cch, ref RC rc, ref CLR clrFore,
			ref CLR clrBack, uint grbit);

	/*----------------------------------------------------------------------------
		%%Function: GL.GetTextMetrics

		Obtain the metrics for the text string rgwch of length cch (without
		actually rendering it).
	----------------------------------------------------------------------------*/
	[DllImport("AGL", EntryPoint = "@103")]
	public static extern PAL_ERROR GetTextMetrics(IntPtr howThis, IntPtr htxFont,
			string /* WCH[] */ rgwch, int cch, out int cx, out int cy);

	/*----------------------------------------------------------------------------
		%%Function: GL.GetBitmapInfo

		Determine the dimensions of the bitmap
	----------------------------------------------------------------------------*/
	[DllImport("AGL", EntryPoint = "@104")]
	public static extern PAL_ERROR GetBitmapInfo(IntPtr howThis, out int cx,
			out int cy);

	/*----------------------------------------------------------------------------
		%%Function: GL.GetIconInfo

		Get the dimensions of the icon
	----------------------------------------------------------------------------*/
	[DllImport("AGL", EntryPoint = "@105")]
	public static extern PAL_ERROR GetIconInfo(IntPtr hicnThis, out int cx,
			out int cy);
			
	/*----------------------------------------------------------------------------
		%%Function: GL.Blt

		Blt from the source rectangle of howSrc to the destination rectangle
		of howThis.
	----------------------------------------------------------------------------*/
	[DllImport("AGL", EntryPoint = "@106")]
	public static extern PAL_ERROR Blt(IntPtr howThis, IntPtr howSrc,
			ref RC rcSrc, ref RC rcDst, int cvKey, AGL_BLT md);
			
	/*----------------------------------------------------------------------------
		%%Function: GL.Icon

		Draw an AGL icon to a AGL How.
	----------------------------------------------------------------------------*/
	[DllImport("AGL", EntryPoint = "@107")]
	public static extern PAL_ERROR Icon(IntPtr howThis, IntPtr hicnSrc, int x,
			int y);

	/*----------------------------------------------------------------------------
		%%Function: GL.GetClip

		Get the current mask.  (This is represented as a rectangle list.)
	----------------------------------------------------------------------------*/
	[DllImport("AGL", EntryPoint = "@108")]
	public static extern PAL_ERROR GetClip(IntPtr howThis, out IntPtr hrnRes);

	/*----------------------------------------------------------------------------
		%%Function: GL.SetClip

		Set the current mask.  (This is represented as a rectangle list.)
	----------------------------------------------------------------------------*/
	[DllImport("AGL", EntryPoint = "@109")]
	public static extern PAL_ERROR SetClip(IntPtr howThis, IntPtr hrnClip);
	
	/*----------------------------------------------------------------------------
		%%Function: GL.GetDpi

		Get the current screen resolution.
	----------------------------------------------------------------------------*/
	[DllImport("AGL", EntryPoint = "@110")]
	public static extern PAL_ERROR GetDpi(out int xDpi, out int yDpi);
	
	/*----------------------------------------------------------------------------
		%%Function: GL.SaveImage

		Save an image to a file.
	----------------------------------------------------------------------------*/
	[DllImport("AGL", EntryPoint = "@111")]
	public static extern PAL_ERROR SaveImage(IntPtr howThis, AGL_IMAGEFORMAT imgfmt,
			object pvDelegate);

	/*----------------------------------------------------------------------------
		%%Function: GL.IsSupportedImageFormat

		Is this file format supported for saving file?
	----------------------------------------------------------------------------*/
	[DllImport("AGL", EntryPoint = "@112")]
	public static extern PAL_ERROR IsSupportedImageFormat(
			AGL_IMAGEFORMAT imgfmt,
			out BOOL fSupported);
	
	/*----------------------------------------------------------------------------
		%%Function: GL.LockBits()

		Locks How header & bits to the calling thread.
	----------------------------------------------------------------------------*/
	[DllImport("AGL", EntryPoint = "@113")]
	public static extern PAL_ERROR LockBits(IntPtr howThis, ref AGL_BITMAPDATA bmpdata);

	/*----------------------------------------------------------------------------
		%%Function: GL.UnlockBits()

		Unlocks How header & bits from the calling thread.
	----------------------------------------------------------------------------*/
	[DllImport("AGL", EntryPoint = "@114")]
	public static extern PAL_ERROR UnlockBits(IntPtr howThis, ref AGL_BITMAPDATA bmpdata);

	/*----------------------------------------------------------------------------
		%%Function: GL.CreatePixfmt

		Create an in-memory away-grid-land How with a pixel format
	----------------------------------------------------------------------------*/
	[DllImport("AGL", EntryPoint = "@115")]
	public static extern PAL_ERROR CreatePixfmt(int cx, int cy, PixelFormat pixfmt,
			out IntPtr howNew);

	/*----------------------------------------------------------------------------
		%%Function: GL.GetHbitmapFromHow
		
		Constructs a GDI hbitmap equivalent to a How.
	----------------------------------------------------------------------------*/
	[DllImport("AGL", EntryPoint = "@116")]
	public static extern PAL_ERROR GetHbitmapFromHow(IntPtr howThis,
			out IntPtr hbitmap);

	/*----------------------------------------------------------------------------
		%%Function: GL.CreateFromHbitmap

		Create a new How from the given bitmap.
	----------------------------------------------------------------------------*/
	[DllImport("AGL", EntryPoint = "@117")]
	public static extern PAL_ERROR CreateFromHbitmap(IntPtr hbitmap,
			out IntPtr howNew);
} // class GL

/// <summary>
/// The system color comes back through cvRes as a plain int, not as a CLR.
/// </summary>
internal static class GLMISC  {	
	/*----------------------------------------------------------------------------
		%%Function: GLMISC.GetSysCv

		Get a system color definition.
	----------------------------------------------------------------------------*/
	[DllImport("AGL", EntryPoint = "@259")]
	public static extern PAL_ERROR GetSysCv(int icvSys, out int cvRes);
} // class GLMISC

/// <summary>
/// Region handles. IsEmpty, IsEqual, ContainsPoint and ContainsRect have no out parameter, so their
/// answer comes back in the PAL_ERROR itself. Copy and CombineRegion write into hrnRes, which is
/// passed by value, so it must already be a live region, for example one made by Create. Neither
/// call can hand back a new handle. Every region made by Create or CreateFromRect goes back through
/// Destroy.
/// </summary>
internal static class RN  {  	
	/*----------------------------------------------------------------------------
		%%Function: Create

		Create a new empty region.
	----------------------------------------------------------------------------*/
	[DllImport("AGL", EntryPoint = "@65")]
	public static extern PAL_ERROR Create(out IntPtr hrnNew);
		
	/*----------------------------------------------------------------------------
		%%Function: CreateFromRect

		Create a new rectangular region from a rect.
	----------------------------------------------------------------------------*/
	[DllImport("AGL", EntryPoint = "@66")]
	public static extern PAL_ERROR CreateFromRect(ref RC rc, out IntPtr hrnNew);

	
	/*----------------------------------------------------------------------------
		%%Function: Destroy

		Destroy region and underlying memory
	----------------------------------------------------------------------------*/
	[DllImport("AGL", EntryPoint = "@67")]
	public static extern PAL_ERROR Destroy(IntPtr hrnThis);

	
	/*----------------------------------------------------------------------------
		%%Function: Clear

		Clear a region
	----------------------------------------------------------------------------*/
	[DllImport("AGL", EntryPoint = "@68")]
	public static extern PAL_ERROR Clear(IntPtr hrnThis);
	
	
	/*----------------------------------------------------------------------------
		%%Function: IsEmpty

		Is region empty?
	----------------------------------------------------------------------------*/
	[DllImport("AGL", EntryPoint = "@69")]
	public static extern PAL_ERROR IsEmpty(IntPtr hrnThis);
	
	
	/*----------------------------------------------------------------------------
		%%Function: IsEqual

		Check to see if two regions are equal.
	----------------------------------------------------------------------------*/
	[DllImport("AGL", EntryPoint = "@70")]
	public static extern PAL_ERROR IsEqual(IntPtr hrnThis, IntPtr hrnCompare);
	
	
	/*----------------------------------------------------------------------------
		%%Function: Copy

		Copy one region to another.
	----------------------------------------------------------------------------*/
	[DllImport("AGL", EntryPoint = "@71")]
	public static extern PAL_ERROR Copy(IntPtr hrnThis, IntPtr hrnRes);
	
	
	/*----------------------------------------------------------------------------
		%%Function: SetRect

		Set to the given rect
	----------------------------------------------------------------------------*/
	[DllImport("AGL", EntryPoint = "@72")]
	public static extern PAL_ERROR SetRect(IntPtr hrnThis, ref RC rc);
	
	
	/*----------------------------------------------------------------------------
		%%Function: SetMaxRect

		Set to the maximum rect (i.e. unbounded)
	----------------------------------------------------------------------------*/
	[DllImport("AGL", EntryPoint = "@73")]
	public static extern PAL_ERROR SetMaxRect(IntPtr hrnThis);
	
	
	/*----------------------------------------------------------------------------
		%%Function: CombineRegion

		Modify this region with respect to another region.
	----------------------------------------------------------------------------*/
	[DllImport("AGL", EntryPoint = "@74")]
	public static extern PAL_ERROR CombineRegion(IntPtr hrnThis, AGL_RBOP rbop,
			IntPtr hrnOther, IntPtr hrnRes);
	
	
	/*----------------------------------------------------------------------------
		%%Function: Offset

		Adjust the region by an x/y offset.
	----------------------------------------------------------------------------*/
	[DllImport("AGL", EntryPoint = "@75")]
	public static extern PAL_ERROR Offset(IntPtr hrnThis, int dx, int dy);
	
	
	/*----------------------------------------------------------------------------
		%%Function: GetBounds

		Get the bounding rect for the region.
	----------------------------------------------------------------------------*/
	[DllImport("AGL", EntryPoint = "@76")]
	public static extern PAL_ERROR GetBounds(IntPtr hrnThis, out RC rcBounds);
	
	
	/*----------------------------------------------------------------------------
		%%Function: ContainsPoint

		Check to see if the point is contained in the given region.
	----------------------------------------------------------------------------*/
	[DllImport("AGL", EntryPoint = "@77")]
	public static extern PAL_ERROR ContainsPoint(IntPtr hrnThis, int x, int y);
	
	
	/*----------------------------------------------------------------------------
		%%Function: ContainsRect

		Check to see if the rect is contained in the given region.
	----------------------------------------------------------------------------*/
	[DllImport("AGL", EntryPoint = "@78")]
	public static extern PAL_ERROR ContainsRect(IntPtr hrnThis, ref RC rc);
	
	
	/*----------------------------------------------------------------------------
		%%Function: Normalize

		Make the given region normalized, i.e. the left and top rects are < the
		right and bottom rects, respectively
	----------------------------------------------------------------------------*/
	[DllImport("AGL", EntryPoint = "@79")]
	public static extern PAL_ERROR Normalize(IntPtr hrnThis);
} // class RN

/// <summary>
/// Font handles (htx) and font family enumerations (hff), following the same PAL_ERROR convention
/// as GL. GetDefaultFontName and GetName take rgwch and cch in the same shape as GetFamilyName,
/// where cch goes in as the capacity of rgwch and comes out as the length of the name.
/// </summary>
internal static class TL {
	/// <summary>
	/// grbitStyle is the FontStyle bit set passed straight through, so Bold | Italic arrives as 3
	/// and Bold | Underline as 5.
	/// </summary>
	[DllImport("AGL", EntryPoint = "@126")]
	public static extern PAL_ERROR Create(
			string wszName,
			int nPointSize,
			FontStyle grbitStyle,
			out IntPtr htxNew);
	
	/// <summary>
	/// The resulting htx is released with Destroy, the same as one from Create.
	/// </summary>
	[DllImport("AGL", EntryPoint = "@127")]
	public static extern PAL_ERROR CreateFromHfont(IntPtr hfont,
			out IntPtr htxNew);
			
	// method on an existing font
	[DllImport("AGL", EntryPoint = "@128")]
	public static extern PAL_ERROR CreateRef(IntPtr htxRef);
	
	/// <summary>
	/// Releases a font handle made by Create or CreateFromHfont. CreateRef has no out parameter and
	/// yields no new handle, so a later Destroy takes the same htx value it was given.
	/// </summary>
	[DllImport("AGL", EntryPoint = "@129")]
	public static extern PAL_ERROR Destroy(IntPtr htxThis);
	
	// Gets the name of of the default font of the system.
	[DllImport("AGL", EntryPoint = "@130")]
	public static extern PAL_ERROR GetDefaultFontName(
			int defnt,
			char[] rgwch,
			ref int cch);
	
	// Obtain name, size and style as individual pieces
	[DllImport("AGL", EntryPoint = "@131")]
	public static extern PAL_ERROR GetName(IntPtr htxThis, char[] rgwch, ref int cch);
		
	/// <summary>
	/// This is the counterpart of the nPointSize passed to Create.
	/// </summary>
	[DllImport("AGL", EntryPoint = "@132")]
	public static extern PAL_ERROR GetSize(IntPtr htxThis, out int nSize);
	
	/// <summary>
	/// The result may hold several bits at once, such as 3 for a bold italic font. Test single bits
	/// with a mask rather than comparing to one member.
	/// </summary>
	[DllImport("AGL", EntryPoint = "@133")]
	public static extern PAL_ERROR GetStyle(IntPtr htxThis, out FontStyle grbitStyle);

	// Convert to underlying HFONT
	[DllImport("AGL", EntryPoint = "@134")]
	public static extern PAL_ERROR GetHfont(IntPtr htxThis, out IntPtr hfont);

	// fill out our array of font families
	[DllImport("AGL", EntryPoint = "@135")]
	public static extern PAL_ERROR CreateEnumeration(out int cFamilies, out IntPtr hffNew);

	/*----------------------------------------------------------------------------
		%%Function: GetFamilyName

		rgch - buffer to retrieve name. if null, do not retrieve.
		cch - as an input, length of buffer; as output, string's length
		nFamily - font family to enumerate, must be in range [0, cFamilies)
	----------------------------------------------------------------------------*/
	[DllImport("AGL", EntryPoint = "@136")]
	public static extern PAL_ERROR GetFamilyName(
			IntPtr hffThis,
			int nFamily,
			char[] rgwch,
			ref int cch);
	
	/// <summary>
	/// Ends the enumeration made by CreateEnumeration. Valid nFamily indices for GetFamilyName run
	/// from 0 to cFamilies - 1, so 0 through 11 when cFamilies is 12.
	/// </summary>
	[DllImport("AGL", EntryPoint = "@137")]
	public static extern PAL_ERROR DestroyEnumeration(IntPtr hffThis);

} // class TL
}

namespace System.Drawing {
/// <summary>
/// No member has the value 0, so a default or zero-initialized ContentAlignment matches none of the
/// named members.
/// </summary>
public enum ContentAlignment
{
	/// <summary>
	/// Each member is a single bit (1, 2, 4), even though the enum carries no Flags attribute.
	/// </summary>
	TopLeft = 1,
	TopCenter = 2,
	TopRight = 4,
}

/// <summary>
/// These values cross into TL.Create and TL.GetStyle unchanged, so renumbering a member changes
/// what is sent to native code.
/// </summary>
[Flags()]
public enum FontStyle
{
	/// <summary>
	/// Regular is the absence of every bit, so (style &amp; Regular) is always 0. Test for it by
	/// comparing the whole value to Regular.
	/// </summary>
	Regular = (int)0,
	Bold = (int)1,
	Italic = (int)2,
	Underline = (int)4,
	Strikeout = (int)8,
}

/// <summary>
/// Pixel is the only member and its value is 2, so the default value 0 names no member.
/// </summary>
public enum GraphicsUnit
{
	Pixel = (int)2,
}

/// <summary>
/// Near is 0, so an unset StringAlignment reads as Near.
/// </summary>
public enum StringAlignment
{
	Near = (int)0,
	Center = (int)1,
	Far = (int)2,
}

/// <summary>
/// Members combine as bits, so NoWrap | NoClip is 0x5000.
/// </summary>
[Flags()]
public enum StringFormatFlags
{
	NoWrap = 0x00001000,
	NoClip = 0x00004000,
}

} // namespace System.Drawing

namespace System.Drawing.Drawing2D {
/// <summary>
/// The values run in sequence rather than as bits, and each names one operation, so members are not
/// combined.
/// </summary>
public enum CombineMode
{
	Replace = (int)0,
	Intersect = (int)1,
Union = (int)2,
	Xor = (int)3,
	Exclude = (int)4,
	Complement = (int)5,
}

/// <summary>
/// Line, Lines, FrameRect, FramePoly and FrameEllipse pass this straight to native code as psPen.
/// Solid is 0 and is therefore the default value.
/// </summary>
public enum DashStyle   
{
	Solid = (int)0,
	Dash = (int)1,
}
} // namespace System.Drawing.Drawing2D

namespace System.Drawing.Imaging {
/// <summary>
/// ReadWrite is ReadOnly | WriteOnly, that is 1 | 2 = 3.
/// </summary>
public enum ImageLockMode
{
	ReadOnly = 0x0001,
	WriteOnly = 0x0002,
	ReadWrite = 0x0003,
}

/// <summary>
/// CreatePixfmt passes these values to native code unchanged, so each one must stay exactly as
/// written. No member is 0, so default(PixelFormat) names no format.
/// </summary>
public enum PixelFormat
{
	Format16bppRgb555 = 0x00021005,
	Format16bppRgb565 = 0x00021006,
	Format24bppRgb = 0x00021808,
	Format32bppRgb = 0x00022009,
}
} // namespace System.Drawing.Imaging
