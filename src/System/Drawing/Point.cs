namespace System.Drawing
{
    /// <include file='doc\Point.uex' path='docs/doc[@for="Point"]/*' />
    /// <devdoc>
    ///    <para>
    ///       Represents an ordered pair of
    ///       x and y integer coordinates that define a point in a two-dimensional
    ///       plane.
    ///    </para>
    /// </devdoc>
    public struct Point {

        /// <include file='doc\Point.uex' path='docs/doc[@for="Point.Empty"]/*' />
        /// <devdoc>
        ///    Creates a new instance of the Point class with member
        ///    data left uninitialized.
        /// </devdoc>
        public static readonly Point Empty = new Point();
        internal Int32 m_x;                             // Do not rename of directly reflected from native layer.
        internal Int32 m_y;                             // Do not rename of directly reflected from native layer.

        /// <include file='doc\Point.uex' path='docs/doc[@for="Point.Point"]/*' />
        /// <devdoc>
        ///    Initializes a new instance of the Point class
        ///    with the specified <see cref='System.Drawing.Size'/>[ ] of integers representing
        ///    an ordered pair.
        /// </devdoc>
        public Point(Int32 x, Int32 y) {
            m_x = x;
            m_y = y;
        }

        /// <include file='doc\Point.uex' path='docs/doc[@for="Point.X"]/*' />
        /// <devdoc>
        ///    Gets or sets the x coordinate of this
        ///    <see cref='System.Drawing.Point'/>
        ///    .
        /// </devdoc>
        public Int32 X {
            get { return this.m_x; }
            set { this.m_x = value; }
        }

        /// <include file='doc\Point.uex' path='docs/doc[@for="Point.Y"]/*' />
        /// <devdoc>
        ///    Gets or sets the y coordinate of this
        ///    <see cref='System.Drawing.Point'/>
        ///    .
        /// </devdoc>
        public Int32 Y {
            get { return this.m_y;}
            set { this.m_y = value; }
        }

        /// <include file='doc\Point.uex' path='docs/doc[@for="Point.IsEmpty"]/*' />
        /// <devdoc>
        ///    <para>
        ///       Specifies whether this <see cref='System.Drawing.Point'/> contains
        ///       values.
        ///    </para>
        /// </devdoc>
        public bool IsEmpty
        {
            // Only (0,0) is empty, the same value as Empty.
            get { return this.m_x == 0 && this.m_y == 0; }
        }

        /// <include file='doc\Point.uex' path='docs/doc[@for="Point.Offset"]/*' />
        /// <devdoc>
        ///    Translates this <see cref='System.Drawing.Point'/> by the specified amount.
        /// </devdoc>
        public void Offset(Int32 dx, Int32 dy)
        {
            this.m_x += dx;
            // In an unchecked context, a sum past Int32.MaxValue wraps to a negative value.
            this.m_y += dy;
        }

        /// <include file='doc\Point.uex' path='docs/doc[@for="Point.Equals"]/*' />
        /// <devdoc>
        /// Output: indicates whether there is an exact match
        /// </devdoc>
        public override bool Equals(Object obj) {
            // Null and any non-Point object give false.
            if (obj is Point) {
                Point comp = (Point)obj;
                
                if (this.m_x == comp.m_x && 
                    this.m_y == comp.m_y)
                    return true;
            }
            return false;
        }

        /// <include file='doc\Point.uex' path='docs/doc[@for="Point.GetHashCode"]/*' />
        /// <devdoc>
        ///    <para>
        ///       Calculates a hashing value.
        ///    </para>
        /// </devdoc>
        public override int GetHashCode() {
            // Swapped or equal coordinates collide: (3,5) and (5,3) both give 6, and (7,7) gives 0
            // as (0,0) does.
            return this.m_x ^ this.m_y;
        }

        /// <include file='doc\Point.uex' path='docs/doc[@for="Point.op_Equality"]/*' />
        /// <devdoc>
        ///    <para>
        ///       Compares two <see cref='System.Drawing.Point'/> objects. The result specifies
        ///       whether the values of the <see cref='System.Drawing.Point.X'/> and <see cref='System.Drawing.Point.Y'/>
        ///       properties of the two <see cref='System.Drawing.Point'/>
        ///       objects are equal.
        ///    </para>
        /// </devdoc>
        public static bool operator ==(Point left, Point right) {
            // Compares fields directly without boxing, unlike Equals.
            return(left.m_x == right.m_x &&
                   left.m_y == right.m_y);
        }

        /// <include file='doc\Point.uex' path='docs/doc[@for="Point.op_Inequality"]/*' />
        /// <devdoc>
        ///    <para>
        ///       Compares two <see cref='System.Drawing.Point'/>
        ///       objects. The result specifies whether the values of the <see cref='System.Drawing.Point.X'/> or <see cref='System.Drawing.Point.Y'/> 
        ///       properties of the two
        ///    <see cref='System.Drawing.Point'/>
        ///    
        ///       objects are unequal.
        ///    </para>
        /// </devdoc>
        public static bool operator !=(Point left, Point right) {
            return !(left == right);
        }
    }
}
