namespace System.Drawing
{
    /// <include file='doc\RectangleF.uex' path='docs/doc[@for="RectangleF"]/*' />
    /// <devdoc>
    ///    <para>Stores the location and size of a rectangular region.</para>
    /// </devdoc>
    public struct RectangleF
    {
        /// <include file='doc\RectangleF.uex' path='docs/doc[@for="RectangleF.Empty"]/*' />
        /// <devdoc>
        ///    <para>
        ///       Represents a <see cref='System.Drawing.RectangleF'/>
        ///       instance with its members uninitialized.
        ///    </para>
        /// </devdoc>
        public static readonly RectangleF Empty = new RectangleF();
        /// <summary>
        /// As in Rectangle, m_cx and m_cy are width and height.
        /// </summary>
        internal float m_x;
        internal float m_y;
        internal float m_cx;
        internal float m_cy;

        /// <include file='doc\RectangleF.uex' path='docs/doc[@for="RectangleF.RectangleF"]/*' />
        /// <devdoc>
        ///    Creates a <see cref='System.Drawing.RectangleF'/>
        ///    object from the specified coordinates, width, and height.
        /// </devdoc>
        public RectangleF(float x, float y, float width, float height) {
            this.m_x = x;
            this.m_y = y;
            this.m_cx = width;
            this.m_cy = height;
        }

        /// <include file='doc\RectangleF.uex' path='docs/doc[@for="RectangleF.X"]/*' />
        /// <devdoc>
        /// 
        /// <para>Gets or sets the x-coordinate of the upper-left corner of the rectangular region defined by this
        /// <see cref='System.Drawing.RectangleF'/> .</para>
        /// 
        /// </devdoc>
        public float X {
            get { return this.m_x;}
            set { this.m_x = value;}
        }

        /// <include file='doc\RectangleF.uex' path='docs/doc[@for="RectangleF.Y"]/*' />
        /// <devdoc>
        /// 
        /// <para>Gets or sets the y-coordinate of the upper-left corner of the rectangular region defined by this 
        /// <see cref='System.Drawing.RectangleF'/>.</para>
        /// 
        /// </devdoc>
        public float Y {
            get { return this.m_y;}
            set { this.m_y = value;}
        }

        /// <include file='doc\RectangleF.uex' path='docs/doc[@for="RectangleF.Width"]/*' />
        /// <devdoc>
        /// 
        /// <para>Gets or sets the width of the rectangular region defined by this
        /// <see cref='System.Drawing.RectangleF'/> .</para>
        /// 
        /// </devdoc>
        public float Width {
            get { return this.m_cx; }
            set { this.m_cx = value; }
        }

        /// <include file='doc\RectangleF.uex' path='docs/doc[@for="RectangleF.Height"]/*' />
        /// <devdoc>
        /// 
        /// <para>Gets or sets the height of the rectangular region defined by this
        /// <see cref='System.Drawing.RectangleF'/>.</para>
        /// 
        /// </devdoc>
        public float Height {
            get { return this.m_cy; }
            set { this.m_cy = value; }
        }

        /// <include file='doc\RectangleF.uex' path='docs/doc[@for="RectangleF.Left"]/*' />
        /// <devdoc>
        /// 
        ///    <para>Gets the x-coordinate of the left edge of this
        ///    <see cref='System.Drawing.RectangleF'/> structure.</para>
        /// 
        /// </devdoc>
        public float Left {
            get { return this.m_x; }
        }

        /// <include file='doc\RectangleF.uex' path='docs/doc[@for="RectangleF.Top"]/*' />
        /// <devdoc>
        /// 
        ///    <para>Gets the y-coordinate of the top edge of this <see cref='System.Drawing.RectangleF'/>structure.</para>
        ///    
        /// </devdoc>
        public float Top {
            get { return this.m_y; }
        }

        /// <include file='doc\RectangleF.uex' path='docs/doc[@for="RectangleF.Right"]/*' />
        /// <devdoc>
        /// 
        ///    <para>Gets the x-coordinate that is the sum of <see cref='System.Drawing.RectangleF.X'/> 
        ///       and <see cref='System.Drawing.RectangleF.Width'/> of this <see cref='System.Drawing.RectangleF'/> .</para>
        /// 
        /// </devdoc>
        public float Right {
            // Right and Bottom are sums, so a negative width puts Right to the left of X.
            get { return this.m_x + this.m_cx; }
        }

        /// <include file='doc\RectangleF.uex' path='docs/doc[@for="RectangleF.Bottom"]/*' />
        /// <devdoc>
        /// 
        ///    <para>Gets the y-coordinate that is the sum of <see cref='System.Drawing.RectangleF.Y'/> 
        ///       and <see cref='System.Drawing.RectangleF.Height'/> of this <see cref='System.Drawing.RectangleF'/> .</para>
        /// 
        /// </devdoc>
        public float Bottom {
            get { return this.m_y + this.m_cy; }
        }

        /// <include file='doc\RectangleF.uex' path='docs/doc[@for="RectangleF.IsEmpty"]/*' />
        /// <devdoc>
        /// 
        /// <para>Tests whether this <see cref='System.Drawing.RectangleF'/> has a <see cref='System.Drawing.RectangleF.Width'/>
        /// or a <see cref='System.Drawing.RectangleF.Height'/> of 0.</para>
        /// 
        /// </devdoc>
        public bool IsEmpty {
            get {
                // Unlike Rectangle.IsEmpty, any width or height at or below zero counts, wherever
                // the origin: (5,5,0,0) is empty here but Rectangle(5,5,0,0) is not.
                return this.m_cx <= 0.0f || this.m_cy <= 0.0f;
            }
        }

        /// <include file='doc\RectangleF.uex' path='docs/doc[@for="RectangleF.Equals"]/*' />
        public override bool Equals(Object obj) {
            if (!(obj is RectangleF)) return false;

            RectangleF c = (RectangleF) obj;
            // Fields compare with float ==, so a NaN field makes a rectangle unequal even to
            // itself.
            return  c.m_x == this.m_x &&
                c.m_y == this.m_y &&
                c.m_cx == this.m_cx &&
                c.m_cy == this.m_cy;
        }

        /// <include file='doc\RectangleF.uex' path='docs/doc[@for="RectangleF.op_Equality"]/*' />
        /// <devdoc>
        ///    <para>
        ///       Checks equality of two Rects
        ///    </para>
        /// </devdoc>
        public static bool operator ==(RectangleF left, RectangleF right) {
            return      left.m_x == right.m_x
                            && left.m_y == right.m_y
                            && left.m_cx == right.m_cx
                            && left.m_cy == right.m_cy;
        }

        /// <include file='doc\RectangleF.uex' path='docs/doc[@for="RectangleF.op_Inequality"]/*' />
        /// <devdoc>
        ///    <para>
        ///       Checks inequality of two Rects.
        ///    </para>
        /// </devdoc>
        public static bool operator !=(RectangleF left, RectangleF right) {
            return !(left == right);
        }

        /// <include file='doc\RectangleF.uex' path='docs/doc[@for="RectangleF.GetHashCode"]/*' />
        /// <devdoc>
        ///    <para>
        ///       Returns a system-generated hash code for this <see cref='System.Drawing.RectangleF'/> structure, 
        /// that can be used for identification purposes.
        ///    </para>
        /// </devdoc>
        public override int GetHashCode() {
            // The (uint) casts convert values, not bit patterns, so fractions are dropped: widths
            // 1.2 and 1.9 hash alike. Equal rectangles still hash alike.
            return (int)((uint)m_x ^ ((uint)m_y << 13 | (uint)m_y >> 19) ^
                              ((uint)m_cx << 26 | (uint)m_cx >> 6) ^
                              ((uint)m_cy  << 7 | (uint)m_cy >> 25));
        }

        /// <include file='doc\RectangleF.uex' path='docs/doc[@for="RectangleF.ToRectangle"]/*' />
        /// <devdoc>
        ///    <para>
        ///       Converts a <see cref='System.Drawing.Rectangle'/> structure to a
        ///    <see cref='System.Drawing.RectangleF'/> structure.
        ///    </para>
        /// </devdoc>
        public static implicit operator RectangleF(Rectangle r) {
            // Int32 to float can lose precision above 2^24: 16777217 becomes 16777216.
            return new RectangleF(r.m_x, r.m_y, r.m_cx, r.m_cy);
        }
    }
}
