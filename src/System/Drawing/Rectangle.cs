namespace System.Drawing
{
    /// <include file='doc\Rectangle.uex' path='docs/doc[@for="Rectangle"]/*' />
    /// <devdoc>
    ///    <para>Stores the location and size of a rectangular region.</para>
    /// </devdoc>
    public struct Rectangle
    {
        /// <include file='doc\Rectangle.uex' path='docs/doc[@for="Rectangle.Empty"]/*' />
        /// <devdoc>
        /// Represents an instance of the <see cref='System.Drawing.Rectangle'/> class with its members uninitialized.
        /// </devdoc>
        public static readonly Rectangle Empty = new Rectangle();
        internal Int32 m_x;
        internal Int32 m_y;
        /// <summary>
        /// m_cx and m_cy are width and height, not right and bottom. Nothing here keeps them
        /// non-negative.
        /// </summary>
        internal Int32 m_cx;
        internal Int32 m_cy;

        /// <include file='doc\Rectangle.uex' path='docs/doc[@for="Rectangle.Rectangle"]/*' />
        /// <devdoc>
        ///    Creates new Rectangle object from specified data
        /// </devdoc>
        public Rectangle(Int32 x, Int32 y, Int32 width, Int32 height) {
            this.m_x = x;
            this.m_y = y;
            this.m_cx = width;
            this.m_cy = height;
        }

        /// <include file='doc\Rectangle.uex' path='docs/doc[@for="Rectangle.Ceiling"]/*' />
        /// <devdoc>
        /// Creates a Rectangle from a RectangleF by calling the
        /// ceiling function on all four the corners of the rectangle.
        /// </devdoc>
        public static Rectangle Ceiling(RectangleF value) {
            // Each field is rounded on its own, not each corner: (0.5, 0, 0.5, 1) gives (1, 0, 1,
            // 1), whose right edge is 2 where the source's was 1.
            return new Rectangle((Int32)Math.Ceiling(value.m_x),
                                 (Int32)Math.Ceiling(value.m_y),
                                 (Int32)Math.Ceiling(value.m_cx),
                                 (Int32)Math.Ceiling(value.m_cy));
        }

        /// <include file='doc\Rectangle.uex' path='docs/doc[@for="Rectangle.Round"]/*' />
        /// <devdoc>
        /// Creates a Rectangle from a RectangleF by rounding all four corners
        /// of the rectangle to the nearest integral value.
        /// </devdoc>
        public static Rectangle Round(RectangleF value) {
            // Math.Round rounds halves to even: 2.5 gives 2 and 3.5 gives 4.
            return new Rectangle((Int32)Math.Round(value.m_x),
                                 (Int32)Math.Round(value.m_y),
                                 (Int32)Math.Round(value.m_cx),
                                 (Int32)Math.Round(value.m_cy));
        }

        /// <include file='doc\Rectangle.uex' path='docs/doc[@for="Rectangle.Truncate"]/*' />
        /// <devdoc>
        /// Creates a <see cref='System.Drawing.Rectangle'/> from a <see cref='System.Drawing.RectangleF'/>
        /// by truncating all four corners of the
        /// rectangle.
        /// </devdoc>
        public static Rectangle Truncate(RectangleF value) {
            // The casts truncate toward zero, so -1.7 gives -1 and 1.7 gives 1.
            return new Rectangle((Int32)value.m_x,
                                 (Int32)value.m_y,
                                 (Int32)value.m_cx,
                                 (Int32)value.m_cy);
        }

        /// <include file='doc\Rectangle.uex' path='docs/doc[@for="Rectangle.X"]/*' />
        /// <devdoc>
        ///    <para>Gets or sets the x-coordinate of
        ///       the upper-left corner of this
        ///    <see cref='System.Drawing.Rectangle'/>
        ///    .</para>
        /// </devdoc>
        public Int32 X {
            get { return this.m_x;}
            set { this.m_x = value;}
        }

        /// <include file='doc\Rectangle.uex' path='docs/doc[@for="Rectangle.Y"]/*' />
        /// <devdoc>
        /// Gets or sets the
        /// y-coordinate of the upper-left corner of this <see cref='System.Drawing.Rectangle'/>.
        /// </devdoc>
        public Int32 Y {
            get { return this.m_y;}
            set { this.m_y = value;}
        }

        /// <include file='doc\Rectangle.uex' path='docs/doc[@for="Rectangle.Width"]/*' />
        /// <devdoc>
        /// <para>Gets or sets the width of this <see cref='System.Drawing.Rectangle'/>.</para>
        /// </devdoc>
        public Int32 Width {
            get { return this.m_cx; }
            set { this.m_cx = value; }
        }

        /// <include file='doc\Rectangle.uex' path='docs/doc[@for="Rectangle.Height"]/*' />
        /// <devdoc>
        /// Gets or sets the 
        /// height of this <see cref='System.Drawing.Rectangle'/>.
        /// </devdoc>
        public Int32 Height {
            get { return this.m_cy; }
            set { this.m_cy = value; }
        }

        /// <include file='doc\Rectangle.uex' path='docs/doc[@for="Rectangle.Left"]/*' />
        /// <devdoc>
        /// <para>Gets the x-coordinate of the
        ///    left edge of this <see cref='System.Drawing.Rectangle'/>.</para>
        /// </devdoc>
        public Int32 Left {
            get { return this.m_x; }
        }
        /// <include file='doc\Rectangle.uex' path='docs/doc[@for="Rectangle.Top"]/*' />
        /// <devdoc>
        /// 
        ///    <para>Gets the y-coordinate of the top
        ///       edge of this <see cref='System.Drawing.Rectangle'/>.</para>
        ///    
        /// </devdoc>
        public Int32 Top {
            get { return this.m_y; }
        }

        /// <include file='doc\Rectangle.uex' path='docs/doc[@for="Rectangle.Right"]/*' />
        /// <devdoc>
        /// 
        ///    <para>Gets the x-coordinate of the right
        ///       edge of this <see cref='System.Drawing.Rectangle'/>.</para>
        ///    
        /// </devdoc>
        public Int32 Right {
            // Right and Bottom are exclusive edges; Contains treats them as outside.
            get { return this.m_x + this.m_cx; }
        }

        /// <include file='doc\Rectangle.uex' path='docs/doc[@for="Rectangle.Bottom"]/*' />
        /// <devdoc>
        /// 
        ///    <para>Gets the y-coordinate of the
        ///       bottom edge of this <see cref='System.Drawing.Rectangle'/>.</para>
        ///    
        /// </devdoc>
        public Int32 Bottom {
            get { return this.m_y + this.m_cy; }
        }

        /// <include file='doc\Rectangle.uex' path='docs/doc[@for="Rectangle.Location"]/*' />
        /// <devdoc>
        /// <para>Gets or sets the coordinates of the upper-left corner of the
        /// rectangular region represented by the <see cref='System.Drawing.Rectangle'/>.</para>
        /// </devdoc>
        public Point Location {
            get {
                return new Point(this.m_x, this.m_y);
            }
            set {
                this.m_x = value.m_x;
                this.m_y = value.m_y;
            }
        }

        /// <include file='doc\Rectangle.uex' path='docs/doc[@for="Rectangle.Size"]/*' />
        /// <devdoc>
        /// <para>Gets or sets the size of this <see cref='System.Drawing.Rectangle'/>.</para>
        /// </devdoc>
        public Size Size {
            get {
                return new Size(this.m_cx, this.m_cy);
            }
            set {
                this.m_cx = value.m_cx;
                this.m_cy = value.m_cy;
            }
        }

        /// <include file='doc\Rectangle.uex' path='docs/doc[@for="Rectangle.IsEmpty"]/*' />
        /// <devdoc>
        /// <para>Tests whether the location and size of this <see cref='System.Drawing.Rectangle'/> are all 0.</para>
        /// </devdoc>
        public bool IsEmpty {
            get {
                // Only all four zero counts as empty. A zero-sized rectangle at (5,5) is not empty
                // here, unlike RectangleF.IsEmpty.
                return       this.m_x == 0 &&
                       this.m_y == 0 &&
                       this.m_cx == 0 &&
                       this.m_cy == 0 ;
            }
        }

        /// <include file='doc\Rectangle.uex' path='docs/doc[@for="Rectangle.GetHashCode"]/*' />
        /// <devdoc>
        /// Returns the HashCode for this <see cref='System.Drawing.Rectangle'/>.
        /// </devdoc>
        public override int GetHashCode() {
            // The shifted pairs rotate y by 13, width by 26 and height by 7 bits before the XOR.
            // Equal rectangles hash alike, and swapped fields tend to differ.
            return this.m_x ^ (this.m_y << 13 | (int)((uint)this.m_y >> 19)) ^
                              (this.m_cx << 26 | (int)((uint)this.m_cx >> 6)) ^
                              (this.m_cy << 7 | (int)((uint)this.m_cy >> 25));
        }

        /// <include file='doc\Rectangle.uex' path='docs/doc[@for="Rectangle.Equals"]/*' />
        /// <devdoc>
        /// <para>Tests whether <paramref name="obj"/> is a <see cref='System.Drawing.Rectangle'/> 
        /// with the same location and size of this Rectangle.</para>
        /// </devdoc>
        public override bool Equals(Object obj) {
            if (!(obj is Rectangle)) return false;

            Rectangle c = (Rectangle) obj;
            return  c.m_x == this.m_x &&
                c.m_y == this.m_y &&
                c.m_cx == this.m_cx &&
                c.m_cy == this.m_cy;
        }

        /// <include file='doc\Rectangle.uex' path='docs/doc[@for="Rectangle.op_Equality"]/*' />
        /// <devdoc>
        ///    <para>Tests whether two <see cref='System.Drawing.Rectangle'/> objects 
        ///       have equal location and size.</para>
        /// </devdoc>
        public static bool operator ==(Rectangle left, Rectangle right) {
            return      left.m_x == right.m_x
                            && left.m_y == right.m_y
                            && left.m_cx == right.m_cx
                            && left.m_cy == right.m_cy;
        }

        /// <include file='doc\Rectangle.uex' path='docs/doc[@for="Rectangle.op_Inequality"]/*' />
        /// <devdoc>
        ///    <para>Tests whether two <see cref='System.Drawing.Rectangle'/> objects 
        ///       differ in location or size.</para>
        /// </devdoc>
        public static bool operator !=(Rectangle left, Rectangle right) {
            return !(left == right);
        }

        /// <include file='doc\Rectangle.uex' path='docs/doc[@for="Rectangle.Contains"]/*' />
        /// <devdoc>
        ///    <para>Determines if the specifed point is contained within the
        ///       rectangular region defined by this <see cref='System.Drawing.Rectangle'/> .</para>
        /// </devdoc>
        public bool Contains(Int32 x, Int32 y) {
            // Half-open: (10,10,5,5) contains (14,14) but not (15,15).
            return this.m_x <= x &&
                x < this.m_x + this.m_cx &&
                this.m_y <= y &&
                y < this.m_y + this.m_cy;
        }

        /// <include file='doc\Rectangle.uex' path='docs/doc[@for="Rectangle.Contains1"]/*' />
        /// <devdoc>
        ///    <para>Determines if the rectangular region represented by
        ///    <paramref name="rect"/> is entirely contained within the rectangular region represented by 
        ///    this <see cref='System.Drawing.Rectangle'/> .</para>
        /// </devdoc>
        public bool Contains(Rectangle rc) {
            // Shared edges count, so a rectangle contains itself.
            return
                this.m_x <= rc.m_x &&
                (rc.m_x + rc.m_cx) <= (this.m_x + this.m_cx) &&
                this.m_y <= rc.m_y &&
                (rc.m_y + rc.m_cy) <= (this.m_y + this.m_cy);
        }

        /// <include file='doc\Rectangle.uex' path='docs/doc[@for="Rectangle.Contains"]/*' />
        /// <devdoc>
        ///    <para>Determines if the rectangular region represented by
        ///    <paramref name="pt"/> is entirely contained within the rectangular region represented by 
        ///    this <see cref='System.Drawing.Rectangle'/> .</para>
        /// </devdoc>
        public bool Contains(Point pt) {
            return Contains(pt.X, pt.Y);
        }        

        /// <include file='doc\Rectangle.uex' path='docs/doc[@for="Rectangle.FromLTRB"]/*' />
        /// <devdoc>
        ///    <para>Creates a <see cref='System.Drawing.Rectangle'/> object from the specified
        ///       left, top, right, and bottom coordinates.</para>
        /// </devdoc>
        public static Rectangle FromLTRB(Int32 left, Int32 top, Int32 right, Int32 bottom) {
            // A right below left gives a negative width.
            return new Rectangle(left, top, right - left, bottom - top);
        }

        /// <include file='doc\Rectangle.uex' path='docs/doc[@for="Rectangle.Inflate"]/*' />
        /// <devdoc>
        ///    <para>Inflates this <see cref='System.Drawing.Rectangle'/> by the 
        ///       specified amount.</para>
        /// </devdoc>
        public void Inflate(Int32 width, Int32 height) {
            this.m_x -=  width;
            this.m_y -=  height;
            // Both sides grow: (10,10,20,20) inflated by (2,3) becomes (8,7,24,26). Negative
            // amounts shrink it and can make the size negative.
            this.m_cx += 2*width;
            this.m_cy +=  2*height;
        }

        /// <include file='doc\Rectangle.uex' path='docs/doc[@for="Rectangle.Intersect"]/*' />
        /// <devdoc>
        ///    <para>Creates a Rectangle that represents the intersection between this 
        ///       Rectangle and rect.</para>
        /// </devdoc>
        public void Intersect(Rectangle rect) {
            // This rectangle is overwritten; with no overlap it becomes Empty.
            Rectangle c = Rectangle.Intersect(rect, this);

            this.m_x = c.m_x;
            this.m_y = c.m_y;
            this.m_cx = c.m_cx;
            this.m_cy = c.m_cy;
        }

        /// <include file='doc\Rectangle.uex' path='docs/doc[@for="Rectangle.Intersect1"]/*' />
        /// <devdoc>
        ///    <para>Creates a rectangle that represents the intersection between
        ///    <paramref name="a"/> and
        ///       <paramref name="b"/>.  If there is no intersection, an
        ///       empty rectangle is returned.</para>
        /// </devdoc>
        public static Rectangle Intersect(Rectangle a, Rectangle b) {
            Int32 x1 = Math.Max(a.m_x, b.m_x);
            Int32 x2 = Math.Min(a.m_x + a.m_cx, b.m_x + b.m_cx);
            Int32 y1 = Math.Max(a.m_y, b.m_y);
            Int32 y2 = Math.Min(a.m_y + a.m_cy, b.m_y + b.m_cy);

            // Touching edges still count: (0,0,10,10) and (10,0,5,5) give (10,0,0,5), not Empty,
            // while IntersectsWith returns false for the same pair.
            if (x2 >= x1 &&
                y2 >= y1) {
				return new Rectangle(x1, y1, x2 - x1, y2 - y1);
            }

            return Empty;
        }

        /// <include file='doc\Rectangle.uex' path='docs/doc[@for="Rectangle.IntersectsWith"]/*' />
        /// <devdoc>
        ///    <para>Determines if this rectangle intersects with 
        ///    <paramref name="rect"/>.</para>
        /// </devdoc>
        public bool IntersectsWith(Rectangle rect) {
            // Strict tests, so rectangles that only share an edge do not intersect.
            return rect.m_x < this.m_x + this.m_cx &&
                this.m_x < rect.m_x + rect.m_cx &&
                rect.m_y < this.m_y + this.m_cy &&
                this.m_y < rect.m_y + rect.m_cy;
        }

        /// <include file='doc\Rectangle.uex' path='docs/doc[@for="Rectangle.Union"]/*' />
        /// <devdoc>
        ///    <para>Creates a rectangle that represents the union between
        ///    <paramref name="a"/> and
        ///       <paramref name="b"/>.</para>
        /// </devdoc>
        public static Rectangle Union(Rectangle a, Rectangle b) {
            // Empty arguments are not skipped. A union with Empty takes in (0,0), so (5,5,2,2)
            // with Empty gives (0,0,7,7).
            Int32 x1 = Math.Min(a.m_x, b.m_x);
            Int32 x2 = Math.Max(a.Right, b.Right);
            Int32 y1 = Math.Min(a.m_y, b.m_y);
            Int32 y2 = Math.Max(a.Bottom, b.Bottom);

			return Rectangle.FromLTRB(x1, y1, x2, y2);
		}

        /// <include file='doc\Rectangle.uex' path='docs/doc[@for="Rectangle.Offset"]/*' />
        /// <devdoc>
        ///    Adjusts the location of this rectangle by the specified amount.
        /// </devdoc>
        public void Offset(Int32 x, Int32 y) {
            this.m_x += x;
            this.m_y += y;
        }
    }
}
