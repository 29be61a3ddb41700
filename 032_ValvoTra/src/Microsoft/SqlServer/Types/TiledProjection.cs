using System;

namespace Microsoft.SqlServer.Types
{
    /// <summary>
    /// GeoPoint3D
    /// </summary>
    internal struct Vector3
    {
        public double x;
        public double y;
        public double z;

        public Vector3(double x, double y, double z)
        {
            this.x = x;
            this.y = y;
            this.z = z;
        }
    }
    /// <summary>
    /// Inverse of a tiled projection that maps planar coordinates onto the unit sphere through the
    /// faces of an octahedron.
    /// </summary>
    internal static class TiledProjection
    {
        /// <summary>
        /// 2^49: Distance from the center to any far edge in our tile construction.
        /// </summary>
        private const double WORSPACE_BOUND = 5.62949953421312E+14;

        /// <summary>
        /// sqrt(3): factor relating 1/sqrt(3) and 1.  Put here because it appears in the 
        /// inverse mapping as well.
        /// </summary>
        private const double m_sqrt3 = 1.7320508075688772;

        /// <summary>
        /// sqrt(2): factor relating 1/sqrt(2) and 1.  Put here because it appears in the 
        /// inverse mapping as well.
        /// </summary>
        private static readonly double M_SQRT2;

        /// <summary>
        /// 1/sqrt(3): the edge length of the cube in these coordinates. Not distorted at all by
        /// projection.
        /// </summary>
        private const double m_sqrtThird = 0.5773502691896257;

        /// <summary>
        /// sqrt(2)/sqrt(3): The distance from the center of the cube to the midpoint of any
        /// edge.
        /// </summary>
        private const double m_sqrt2Thirds = 0.816496580927726;

        /// <summary>
        /// Workspace bounding values.
        /// </summary>
        private static readonly double m_extent;

        /// <summary>
        /// The scale required to match our distance to 2^49.
        /// </summary>
        private static readonly double m_scale;

        /// <summary>
        /// The constant term of the third component of the forward projection
        /// </summary>
        private static readonly double m_inverseConstantTerm;

        /// <summary>
        /// Static constructor
        /// </summary>
        static TiledProjection()
        {
            M_SQRT2 = Math.Sqrt(2);
            // Half the workspace bound, 2^48, so each half of the full plane spans 2^49 units.
            m_extent = WORSPACE_BOUND / 2;
            double gridSize = 1.0;
            // Scales so that 1.5 edge-midpoint distances of the cube map onto the half extent:
            // 2^48 / (0.8165 * 1.5), roughly 2.3e14.
            m_scale = m_extent / (m_sqrt2Thirds * 1.5 * gridSize);
            // Constant part of the reconstructed z, in the same scaled units as x and y.
            m_inverseConstantTerm = m_sqrt3 * m_scale;
        }

        /// <summary>
        /// Compute the inverse of Project using the vertical slice-based reconstruction.
        /// </summary>
        public static Vector3 InverseProject(double x, double y)
        {
            double select;
            // The diagonals y = x and y = -x split the plane into four triangles, and each
            // triangle picks the coordinate that sets the octahedron face.
            if (y >= x)
            {
                // Use top or left.
                if (y >= -x)
                {
                    // Use top.
                    select = -y;
                }
                else
                {
                    // Use left.
                    select = x;
                }
            }
            else
            {
                // Use bottom or right.
                if (y >= -x)
                {
                    // Use right.
                    select = -x;
                }
                else
                {
                    // Use bottom.
                    select = y;
                }
            }

            // The exactly one octahedron edge face that this point projects to will
            // be selected and its 'constant' parameter will appear as the 'n' component
            // of this vector at this time.
            double z = m_inverseConstantTerm + M_SQRT2 * select;

            // Never zero here, because z includes the positive constant term and select is never
            // positive, so z only reaches zero far from the origin.
            double length = Math.Sqrt(x * x + y * y + z * z);

            // Normalizing puts the point on the unit sphere, so the result works as direction
            // cosines for the latitude and longitude code.
            return new Vector3(x / length, y / length, z / length);
        }
    }
}
