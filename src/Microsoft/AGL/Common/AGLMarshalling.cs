/*
 * Converts between managed drawing values and the flat forms the native GL layer uses, and turns
 * native results into exceptions. CLR, PT and RC carry colors, points and rectangles; RC keeps
 * right and bottom as inclusive edges, so its conversions add or subtract one. MISC maps BOOL and
 * PAL_ERROR results, with HandleAr throwing for any negative code, and gathers a stream's bytes
 * into a MemoryStream whose buffer can be handed over. StreamWrapper wraps a Stream in a
 * StreamCallback so native code can seek, read and write it. Res resolves messages such as the one
 * HandleAr uses.
 */
#region Using directives

using System;
using System.Drawing;
using System.Collections;   // for ArrayList
using System.IO;            // for Stream
using System.Reflection;    // for BindingsFlags
using System.Runtime.InteropServices;   // for Marshal

using Microsoft.AGL.Common;
using Microsoft.AGL.Drawing;

#endregion

namespace Microsoft.AGL.Common
{
	internal sealed class Res
	{
		#region Constructor

		static Res()
		{
			// Built once per type load; every HasString and GetString call forwards to this
			// instance, keyed by the Res type and the name AGL.
			g_sr = new System.SRSupport(typeof(Res), "AGL");
		}

		#endregion Constructor

		// has string by id
		internal static bool HasString(int name) { return g_sr.HasString(name); }

		// has string by name
		internal static bool HasString(string name) { return g_sr.HasString(name); }

		// gives string by id
		internal static string GetString(int resource, params object[] args) { return g_sr.GetString(resource, args); }

		// gives string by name
		internal static string GetString(string key, params object[] args) { return g_sr.GetString(key, args); }

		// symbols
		internal const int agl_useinvoke = 0;
		private static System.SRSupport g_sr;
	};

	// CLR
	internal struct CLR
	{
		// construct (system flag/value)
		internal CLR (bool fSys, int nVal)
		{
			m_fSys = fSys;
			m_nVal = nVal;
		}

		// color from CLR
		internal Color ToColor ()
		{
			// A system flag treats m_nVal as a system color index; otherwise it is a packed ARGB
			// value.
			return m_fSys ? Color.FromSysIcv(m_nVal) : Color.FromArgb(m_nVal);
		}

		// data
		internal bool m_fSys;
		internal int m_nVal;
	};

	// PT
	internal struct PT
	{
		// construct from point
		internal PT (Point point)
		{
			m_x = point.X;
			m_y = point.Y;
		}

		// Point from PT
		internal static Point PointFromPt (PT pt)
		{
			return new Point(pt.m_x, pt.m_y);
		}

		// data
		internal int m_x, m_y;
	};

	// RC
	internal struct RC
	{
		// rect from rectangle
		internal static RC FromRect (Rectangle rect)
		{
			return FromXYWH (rect.Left, rect.Top, rect.Width, rect.Height);
		}

		// rect from xywh
		internal static RC FromXYWH (int x, int y, int cx, int cy)
		{
			// Width and height count pixels, while the result's right and bottom are inclusive
			// edges. For (10, 20, 5, 3) the else branch gives left 10, top 20, right 14, bottom
			// 22, and Width gives 14 - 10 + 1 = 5.
			RC rc =  new RC();
			// When both sizes are negative, left and top move back by one: (10, 20, -5, -3) gives
			// left 9, top 19, right 5, bottom 17.
			if (cx < 0 && cy < 0)
			{
				rc.m_xLeft = x - 1;
				rc.m_yTop = y - 1;                    
				rc.m_xRight = x + cx;                  
				rc.m_yBot = y + cy;                    
			}
			else
			{
				rc.m_xLeft = x;
				rc.m_yTop = y;                    
				// With only one negative size, that axis steps back toward the origin: cx = -5
				// from x = 10 gives right 6 while left stays 10.
				if (cx >= 0)
					rc.m_xRight = x + cx - 1;          
				else
					rc.m_xRight = x + cx + 1;

				if (cy >= 0)
					rc.m_yBot = y + cy - 1;          
				else
					rc.m_yBot = y + cy + 1;
			}
			return rc;
		}

		// rect from ltrb
		internal static RC FromLTRB (int xLeft, int yTop, int xRight, int yBot)
		{
			return new RC() {m_xLeft = xLeft, m_yTop = yTop, m_xRight = xRight, m_yBot = yBot};
		}

		// rectangle from rect
		internal static Rectangle RectangleFromRc (RC rc)
		{
			// Adds one back because Rectangle's right and bottom are exclusive; left 10, right 14
			// becomes a Rectangle of width 5.
			return Rectangle.FromLTRB(rc.m_xLeft, rc.m_yTop, rc.m_xRight + 1, rc.m_yBot + 1);
		}

		// width
		internal int Width
		{
			get { return m_xRight - m_xLeft + 1; }
		}

		// height
		internal int Height
		{
			get { return m_yBot - m_yTop + 1; }
		}

		// data
		internal int m_xLeft, m_yTop, m_xRight, m_yBot;
	};

	// MISC
	internal class MISC
	{
		// bool to boolean
		internal static BOOL BoolFromF (bool f)
		{
			return f ? BOOL.fTrue : BOOL.fFalse;
		}

		// boolean to bool
		internal static bool FFromBool (BOOL boolIn)
		{
			// Any value other than fFalse counts as true.
			return boolIn != BOOL.fFalse;
		}

		// handle Ar
		internal static void HandleAr (PAL_ERROR ar)
		{
			// Zero and positive results return without effect; only negative codes throw, each
			// known code mapped to its managed exception and any other to a plain Exception.
			if (ar < 0)
			{
				switch (ar)
				{
					case PAL_ERROR.OOM:
						throw new System.OutOfMemoryException();

					case PAL_ERROR.InvalidHandle:
						throw new System.ObjectDisposedException("");
						
					case PAL_ERROR.BadParam:
						throw new System.ArgumentException();
						
					case PAL_ERROR.Unimplemented:
						throw new System.NotSupportedException();
						
					case PAL_ERROR.InvalidThreadId:
						// Uses the message registered under Res.agl_useinvoke.
						throw new System.NotSupportedException(Res.GetString(Res.agl_useinvoke));
						
					default:
						throw new System.Exception();
				}
			}
		}

		// memorystream
		internal static MemoryStream CreateMemoryStream (System.IO.Stream stream)
		{
			if (stream == null)
			{
				throw new System.ArgumentException();
			}
			MemoryStream mstream;
			byte[] rgb;
			bool fGot = false;
			try
			{
				// Reuses the caller's MemoryStream only when its exposable flag equals whether its
				// runtime type is exactly MemoryStream and GetBuffer succeeds; any exception here
				// is swallowed and leads to the copying path.
				if ((mstream = stream as MemoryStream) != null && mstream._exposable == (mstream.GetType() == typeof(MemoryStream)))
				{
					rgb = mstream.GetBuffer();
				}
				else
				{
					rgb = null;
				}
				fGot = (rgb != null);
			}
			catch {}
			if (fGot)
			{
				// The returned stream is then the caller's own object, not a copy.
				mstream = (MemoryStream)stream;
			}
			else
			{
				try
				{
					// Reads what is left from the current position, until the stream ends. The
					// length is cut to int.
					int cb = (int)(stream.Length - stream.Position);
					// Read may return fewer bytes than asked, so the loop continues until cb bytes
					// arrive or Read returns zero, and the array is trimmed to what was actually
					// read.
					rgb = new byte[cb];
					int cbGot = 0, cbRead;
					while (cbGot < cb && (cbRead = stream.Read(rgb, cbGot, cb - cbGot)) > 0)
						cbGot += cbRead;
					if (cbGot < cb)
						System.Array.Resize(ref rgb, cbGot);
				}
				catch (System.NotSupportedException)
				{
					// Streams that do not support Length or Position fall back to reading blocks
					// until the end.
					rgb = ReadByteArray(stream);
				}
				// Read-only and exposable, so the bitmap loader can take its buffer through
				// GetBuffer.
				mstream = new MemoryStream(rgb, 0, rgb.Length, false /* writable */, true /* exposable */);
			}
			return mstream;
		}

		// process a stream into a byte[] array
		internal static byte[] ReadByteArray(System.IO.Stream stream)
		{
			// Collects blocks that start at 1024 bytes and double up to 8192, then joins them into
			// one array of exactly the bytes read.
			ArrayList rgb = new ArrayList(4);

			int cbBlock = 1024;    // Initial read size
			int cbRead  = -1;      // Initial condition to spin loop
			int cbReadTotal = 0;   // Total count 'read'
			int count = 0;         // Bytes filled in the current block
			byte[] block = new byte[cbBlock];

			// Add the first block of bytes
			rgb.Add(block);

			while (cbRead != 0) // Read will return 0 when no more bytes exist
			{
				// A new block is added only when the current one is full. For a 3000-byte stream
				// the first block takes 1024 bytes, a 2048-byte block takes 1976, and the next
				// Read returns 0.
				if (count == block.Length)
				{
					cbBlock = System.Math.Min(cbBlock * 2, 8192);
					block = new byte[cbBlock];
					count = 0;
					rgb.Add(block);                                           
				}
				cbRead = stream.Read(block, count, block.Length - count);
				count += cbRead;                                              
				cbReadTotal += cbRead;                                         
			}

			// Allocate a byte[] for the data
			byte[] cachedStreamData = new byte[cbReadTotal];

			// Copy the data
			count = 0;
			foreach (byte[] it in rgb)
			{
				// The last block may be partly filled; copying is capped by the bytes still owed,
				// so blocks after it copy nothing. In the 3000-byte case this copies 1024 then
				// 1976 bytes.
				cbBlock = System.Math.Min(it.Length, cbReadTotal);
				if (cbBlock > 0)
				{
					System.Buffer.BlockCopy(it, 0, cachedStreamData, count, cbBlock);
					count += cbBlock;
					cbReadTotal -= cbBlock;
				}
			}

			return cachedStreamData;
		}
	};

	// StreamWrapper
	internal class StreamWrapper
	{
		// constructor
		private StreamWrapper (System.IO.Stream stream)
		{
			m_stream = stream;
		}

		// stream operation
		private void StreamOp (AGL_STREAMCMD strcmd, IntPtr pbData, ref int cbData, ref long seekpos)
		{
			// Native code picks the operation; for SEEK, cbData carries the SeekOrigin and seekpos
			// returns the new position.
			switch (strcmd)
			{
				case AGL_STREAMCMD.SEEK:
					seekpos = m_stream.Seek (seekpos, (System.IO.SeekOrigin)cbData);
					break;
				case AGL_STREAMCMD.WRITE:
					byte[] rgbOut = new byte[cbData];
					Marshal.Copy (pbData, rgbOut, 0, cbData);
					m_stream.Write (rgbOut, 0, cbData);
					break;
				case AGL_STREAMCMD.READ:
					// Data passes through a managed buffer; for READ, cbData is replaced with the
					// count actually read, and only that many bytes reach pbData.
					byte[] rgbIn = new byte[cbData];
					cbData = m_stream.Read (rgbIn, 0, cbData);
					Marshal.Copy (rgbIn, 0, pbData, cbData);
					break;
				default:
					throw new System.NotSupportedException();
			}
		}

		// create stream callback
		public static StreamCallback CreateStreamCallback (System.IO.Stream stream)
		{
			// Each call makes a new wrapper bound to the given stream; the delegate keeps it
			// reachable through its StreamOp target.
			StreamWrapper sw = new StreamWrapper (stream);
			StreamCallback cb = new StreamCallback (sw.StreamOp);
			return cb;
		}

		internal delegate void StreamCallback(AGL_STREAMCMD strcmd, IntPtr pbData, ref int cbData, ref long seekpos);
		internal System.IO.Stream m_stream;
	};

	// MethodCaller
	internal class MethodCaller
	{
		private static object MethodCallerFunction (Type type, Object target, string functionname, BindingFlags flags, object[] parameters)
		{
			// Looks the method up by name and binding flags, then invokes it on target, which may
			// be null for static methods.
			MethodInfo mi = type.GetMethod(functionname, flags);
			return mi.Invoke (target, parameters);
		}

		private static object MethodCallerFunction2 (Type type, Object target, string functionname, Type[] types, object[] parameters)
		{
			// Same lookup and invoke, but picks an overload by its parameter types.
			MethodInfo mi = type.GetMethod(functionname, types);
			return mi.Invoke (target, parameters);
		}

		// data
		internal static MethodCallerHandler Call = new MethodCallerHandler(MethodCallerFunction);
		/// <summary>
		/// Call2 exposes the lookup by parameter types through a delegate, as Call does for the
		/// lookup by flags.
		/// </summary>
		internal static MethodCallerHandler2 Call2 = new MethodCallerHandler2(MethodCallerFunction2);
	};
}
