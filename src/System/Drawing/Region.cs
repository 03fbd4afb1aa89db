/*
 * Represents a region as a handle plus an m_fInfinite flag, so an unbounded region is expressed by
 * the flag rather than by the handle's contents. Each query checks the flag first and consults the
 * handle only when the region is finite. The public set operations all go through RegionOp.
 * RegionOp settles every case with an infinite operand in managed code and passes only
 * finite–finite pairs to RN.CombineRegion.
 */
namespace System.Drawing {
	using System;
	using Microsoft.AGL.Common;
	using Microsoft.AGL.Drawing;

	public sealed class Region : MarshalByRefObject, IDisposable {
		internal IntPtr				m_hrn;
		/// <summary>
		/// When true, queries ignore whatever m_hrn holds.
		/// </summary>
		internal bool				m_fInfinite;
	
		public Region() {
			PAL_ERROR pe = RN.Create(out m_hrn);
			MISC.HandleAr(pe);
			
			// The default is an empty region so we need to
			// set this to true.
			m_fInfinite = true;
		}

		public Region(Rectangle rect) {
			PAL_ERROR pe;
			RC rc = RC.FromRect(rect);

			pe = RN.CreateFromRect(ref rc, out m_hrn);
			MISC.HandleAr(pe);

			m_fInfinite = false;
		}

		~Region() {
			// Perform cleanup - only GC thread
			Dispose(false);
		}

		/// <summary>
		/// A zero clip handle is taken as infinite. A fresh handle is then created, so m_hrn is
		/// nonzero once the call succeeds.
		/// </summary>
		internal Region(IntPtr how) {
			PAL_ERROR pe = GL.GetClip(how, out m_hrn);
			if (pe >= 0) {
				if (this.m_hrn != IntPtr.Zero)
					m_fInfinite = false;
				else {
					m_fInfinite = true;
					pe = RN.Create(out m_hrn);
				}
			}
			MISC.HandleAr(pe);
		}

		/// <summary>
		/// The temporary rectangle region is disposed in finally, even if the operation throws.
		/// </summary>
		internal void RegionOp(Rectangle rect, AGL_RBOP rbop) {
			Region region = new Region(rect);
			try {
				RegionOp(region, rbop);
			} catch (Exception e) {
				throw e;
			} finally { 
				region.Dispose();
			}
		}

		internal void RegionOp(Region region, AGL_RBOP rbop) {
			PAL_ERROR pe;
			Region regionTemp;

			// This region is finite and the other is infinite. Intersect leaves this region
			// unchanged, Union makes it infinite, Diff empties it, and Xor combines it with a
			// temporary region filled by RN.SetMaxRect.
			if (!m_fInfinite) {
				if (!region.m_fInfinite) {
					pe = RN.CombineRegion(m_hrn, rbop, region.m_hrn, m_hrn);
					MISC.HandleAr(pe);
				} else {
					switch (rbop) {
						case AGL_RBOP.rbopIntersect:
							break;
						
						case AGL_RBOP.rbopUnion:
							MakeInfinite();
		            		break;
						
						case AGL_RBOP.rbopDiff:
							MakeEmpty();
							break;

						case AGL_RBOP.rbopXor:
							regionTemp = new Region();												
							pe = RN.SetMaxRect(regionTemp.m_hrn);
							regionTemp.m_fInfinite = false;
							MISC.HandleAr(pe);

            				pe = RN.CombineRegion(m_hrn, rbop, regionTemp.m_hrn, m_hrn);
							MISC.HandleAr(pe);
							regionTemp.Dispose();
							break;

						default:
            				break;
					}
				}
			} else {
				// This region is infinite and the other is finite. Union keeps it infinite and
				// Intersect copies the other's handle. Diff and Xor first fill this handle with
				// RN.SetMaxRect, then clear the flag, then combine.
				if (!region.m_fInfinite) {
					switch (rbop) {
						case AGL_RBOP.rbopUnion:
							break;
						
						case AGL_RBOP.rbopIntersect:
							pe = RN.Copy(region.m_hrn, m_hrn);
							MISC.HandleAr(pe);

							m_fInfinite = false;
							break;
						
          				case AGL_RBOP.rbopDiff:
							pe = RN.SetMaxRect(m_hrn);
							MISC.HandleAr(pe);

							m_fInfinite = false;

							pe = RN.CombineRegion(m_hrn, rbop, region.m_hrn, m_hrn);
							MISC.HandleAr(pe);
							break;
						
						case AGL_RBOP.rbopXor:
							pe = RN.SetMaxRect(m_hrn);
							MISC.HandleAr(pe);

							m_fInfinite = false;

							pe = RN.CombineRegion(m_hrn, rbop, region.m_hrn, m_hrn);
							MISC.HandleAr(pe);
							break;

						default:
							break;
					}
				} else {
					// Both regions are infinite. Diff and Xor give an empty region, and Intersect
					// and Union leave this region infinite.
					switch (rbop) {
						case AGL_RBOP.rbopDiff:
						case AGL_RBOP.rbopXor:
							MakeEmpty();
							break;
			
						case AGL_RBOP.rbopIntersect:
						case AGL_RBOP.rbopUnion:
						default:
							break;
					}
				}
			}
		}

		/// <summary>
		/// new Region() supplies the handle. The flag is then copied and the handle contents copied
		/// into it.
		/// </summary>
		public Region Clone() {
			PAL_ERROR pe;
			Region region = new Region();
			region.m_fInfinite = m_fInfinite;
			pe = RN.Copy(m_hrn, region.m_hrn);
			MISC.HandleAr(pe);
			return region;
		}

	    public void Dispose() {
	        Dispose(true);
	        GC.SuppressFinalize(this);
	    }

	    /// <summary>
	    /// The zero check makes repeated calls harmless. A disposed region also reports itself as
	    /// not infinite.
	    /// </summary>
	    private void Dispose(bool disposing) {
	        // Perform cleanup - can be called by GC thread
	        // or from user code.
	        if (m_hrn != IntPtr.Zero) {
				RN.Destroy(m_hrn);
				m_hrn = IntPtr.Zero;
			}
	        m_fInfinite = false;
	    }

		public void Complement(Rectangle rect) {
			Region region = new Region(rect);
			try {
				Complement(region);
			} catch (Exception e) {
				throw e;
			} finally {
				region.Dispose();
			}
		}

		/// <summary>
		/// Computes region minus this on a clone, then copies the result and its flag back. For
		/// example, if this is infinite and region is finite, the clone's Diff empties it, so this
		/// becomes empty and finite.
		/// </summary>
		public void Complement(Region region) {
			PAL_ERROR pe;

			Region regionTemp = region.Clone();
			try {
				regionTemp.Exclude(this);
				pe = RN.Copy(regionTemp.m_hrn, m_hrn);
				MISC.HandleAr(pe);
				this.m_fInfinite = regionTemp.m_fInfinite;
			} catch (Exception e) {
				throw e;
			} finally {
				regionTemp.Dispose();
			}
		}

		/// <summary>
		/// Two infinite regions are equal without looking at their handles. An infinite and a
		/// finite region are never equal.
		/// </summary>
		public bool Equals(Region region, Graphics g) {
			if (m_fInfinite != region.m_fInfinite)
				return false;
			else if (m_fInfinite)
				return true;
			else {
				// Only a Success (0) result gives true.
				PAL_ERROR pe = RN.IsEqual(m_hrn, region.m_hrn);
				MISC.HandleAr(pe);

				return pe == PAL_ERROR.Success;
			}
		}

		public void Exclude(Rectangle rect) {
			RegionOp(rect, AGL_RBOP.rbopDiff);
		}

		public void Exclude(Region region) {
			RegionOp(region, AGL_RBOP.rbopDiff);
		}

		/// <summary>
		/// An infinite region reports a box from -0x400000 with size 0x800000, which spans x and y
		/// from -4194304 to 4194304.
		/// </summary>
		public RectangleF GetBounds(Graphics g) {	
			if (!m_fInfinite) {
				PAL_ERROR pe;
				RC boundingrect;
				pe = RN.GetBounds(m_hrn, out boundingrect);
				MISC.HandleAr(pe);

				return RC.RectangleFromRc(boundingrect);
			} else {
				return new RectangleF(-0x00400000,
									  -0x00400000,
									   0x00800000,
									   0x00800000);
			}
		}
 
		public void Intersect(Rectangle rect) {
			RegionOp(rect, AGL_RBOP.rbopIntersect);
		}
		 
		public void Intersect(Region region) {
			RegionOp(region, AGL_RBOP.rbopIntersect);
		}
 
		/// <summary>
		/// An infinite region is never empty. For a finite one, 0 (Empty) gives true and 0x1001
		/// (NotEmpty) gives false.
		/// </summary>
		public bool IsEmpty(Graphics g) {
			if (!m_fInfinite) {
				PAL_ERROR pe = RN.IsEmpty(m_hrn);
				MISC.HandleAr(pe);

				return (pe == PAL_ERROR.Success);
			} else {
				return false;
			}
		}
		 
		public bool IsInfinite(Graphics g) {
			return m_fInfinite;
		}

		public bool IsVisible(float x, float y) {
			// The int casts truncate toward zero, so (2.9, -0.5) is tested as the point (2, 0).
			return IsVisible(new Point((int)x, (int)y));
		}
		 
		public bool IsVisible(Point point) {
			if (!m_fInfinite) {
				PAL_ERROR pe = RN.ContainsPoint(m_hrn, point.m_x, point.m_y);
				MISC.HandleAr(pe);

				return (pe == PAL_ERROR.Success);
			} else {
				return true;
			}
		}
		 
		public bool IsVisible(Rectangle rect) {
			if (!m_fInfinite) {
				PAL_ERROR pe;
				RC rc = RC.FromRect(rect);

				pe = RN.ContainsRect(m_hrn, ref rc);
				MISC.HandleAr(pe);

				return (pe == PAL_ERROR.Success);
			} else {
				return true;
			}
		}
 
		/// <summary>
		/// The flag is cleared only if the clear succeeded.
		/// </summary>
		public void MakeEmpty() {
			PAL_ERROR pe = RN.Clear(m_hrn);
			if (pe >= 0)
				m_fInfinite = false;
			MISC.HandleAr(pe);
		}
		 
		/// <summary>
		/// Only the flag changes. The handle keeps its old contents, which queries skip while the
		/// flag is true.
		/// </summary>
		public void MakeInfinite() {
			m_fInfinite = true;
		}

		/// <summary>
		/// Translating an infinite region changes nothing.
		/// </summary>
		public void Translate(int dx, int dy) {
			if (!m_fInfinite) {
				PAL_ERROR pe = RN.Offset(m_hrn, dx, dy);
				MISC.HandleAr(pe);
			}
		}
 
		public void Union(Rectangle rect) {
			RegionOp(rect, AGL_RBOP.rbopUnion);
		}

		public void Union(Region region) {
			RegionOp(region, AGL_RBOP.rbopUnion);
		}
 
		public void Xor(Rectangle rect) {
			RegionOp(rect, AGL_RBOP.rbopXor);
		}

		public void Xor(Region region) {
			RegionOp(region, AGL_RBOP.rbopXor);
		}
	}
}
