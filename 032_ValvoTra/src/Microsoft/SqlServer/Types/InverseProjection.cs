using System;

namespace Microsoft.SqlServer.Types
{
    /// <summary>
    /// Provides a read-only geometry input implementation that performs its
    /// inverse on the input before passing it on to our geography sink.
    ///
    /// We assume that the given geometry is defined in global coordinates in
    /// the typical range of extent... that is, every coordinate looks
    /// something like [-2^n, 2^n] and within the range of an int64.
    /// </summary>
    internal class InverseProjection : IGeometrySink
    {
        /// <summary>
        /// 2^49, the full width in x. SizeY is 2^50, twice as tall, because each hemisphere takes
        /// one 2^49 square.
        /// </summary>
        public const long SizeX = 562949953421312;
        public const long SizeY = 1125899906842624;

        /// <summary>
        /// The DEG/RAD constant to take us from radians and send us back to decimal.
        /// </summary>
        private const double s_toDegrees = 57.29577951308232;

        /// <summary>
        /// Our official sink for geography results.
        /// </summary>
        private IGeographySink sink;

        /// <summary>
        /// The last coordinate we processed, saved for the construction of arcs.
        /// </summary>
        private double lastX;

        /// <summary>
        /// The last coordinate we processed, saved for the construction of arcs.
        /// </summary>
        private double lastY;

        /// <summary>
        /// The inverse projection is initialized with the sink that should receive
        /// geography inputs.
        /// </summary>
        /// <param name="sink">the sink to receive geographies</param>
        public InverseProjection(IGeographySink sink)
        {
            this.sink = sink;
        }

        #region IGeometrySink Members

        /// <summary>
        /// Set the global coordinate system we want to use in our output, should
        /// it still have one. This coordinate system depends on the coordinate
        /// system handling in the sink and may be ignored.
        /// </summary>
        /// <param name="srid">the ID of the spatial reference identifier.</param>
        public void SetSrid(int srid)
        {
            // The output is always WGS 84 (4326), whatever srid the planar input carried.
            this.sink.SetSrid(4326);
        }

        /// <summary>
        /// Indicate the beginning of a geometry/geography keyword one time in the stream.
        /// </summary>
        /// <param name="type">the type</param>
        public void BeginGeometry(OpenGisGeometryType type)
        {
            // The cast assumes the geometry and geography type enums share numeric values.
            this.sink.BeginGeography((OpenGisGeographyType)type);
        }

        /// <summary>
        /// Indicate the beginning of a new figure within the geography types
        /// MultiPolygon, GeometryCollection, and MultiLineString.
        /// </summary>
        /// <param name="x">the x component of a global point</param>
        /// <param name="y">the y component of a global point</param>
        /// <param name="z">the z component of the point or null</param>
        /// <param name="m">the m component of the point or null</param>
        public void BeginFigure(double x, double y, double? z, double? m)
        {
            // The planar point is kept so the next AddLine can build a midpoint in planar space.
            Vector3 pt = Convert(x, y);
            this.sink.BeginFigure(Latitude(pt), Longitude(pt), z, m);
            this.lastX = x;
            this.lastY = y;
        }

        /// <summary>
        /// Adds a line segment to the current figure build starting at the most
        /// recently specified point.
        /// </summary>
        /// <param name="x">the x component of a global point</param>
        /// <param name="y">the y component of a global point</param>
        /// <param name="z">the z component of the point or null</param>
        /// <param name="m">the m component of the point or null</param>
        public void AddLine(double x, double y, double? z, double? m)
        {
            // A planar midpoint is sent before each endpoint, so every straight planar segment
            // becomes two geodesic arcs that follow the projected edge more closely. Z and m of
            // the endpoint are reused for the midpoint.
            Vector3 pt = Convert((x + this.lastX) / 2, (y + this.lastY) / 2);
            this.sink.AddLine(Latitude(pt), Longitude(pt), z, m);
            pt = Convert(x, y);
            this.sink.AddLine(Latitude(pt), Longitude(pt), z, m);
            // lastX and lastY stay in planar units, never in degrees, so the next midpoint is
            // averaged in the projected plane.
            this.lastX = x;
            this.lastY = y;
        }

        /// <summary>
        /// Indicate the end of a figure within the formation of a complex geography.
        /// </summary>
        public void EndFigure()
        {
            this.sink.EndFigure();
        }

        /// <summary>
        /// Indicate the end of a geometry/geography keyword in the text stream.
        /// </summary>
        public void EndGeometry()
        {
            this.sink.EndGeography();
        }

        #endregion

        /// <summary>
        /// Convert an unprojected planar coordinate to a point on the unit sphere.
        /// </summary>
        /// <param name="x">the x coordinate of a standard projected geometry input</param>
        /// <param name="y">the y coordinate of a standard projected geometry input</param>
        /// <returns>the corresponding point on the unit sphere</returns>
        public static Vector3 Convert(double x, double y)
        {
            // The upper half-plane maps to one hemisphere. Its center is shifted from y = SizeX/2
            // to the origin before the inverse is taken.
            if (y >= 0)
            {
                Vector3 pt = TiledProjection.InverseProject(x, y - InverseProjection.SizeX / 2);
                return new Vector3(pt.x, pt.y, pt.z);
            }
            else
            {
                // The lower half is shifted up by SizeX/2, then mirrored by negating y and z,
                // which places it in the opposite hemisphere.
                Vector3 pt = TiledProjection.InverseProject(x, y + InverseProjection.SizeX / 2);
                return new Vector3(pt.x, -pt.y, -pt.z);
            }
        }

        /// <summary>
        /// Find the latitude within our global coordinates given that Z is sin(theta)
        /// and we're using a spherical ellipsoid.
        /// </summary>
        private static double Latitude(Vector3 v)
        {
            // Values clamped at or beyond ±1 keep Asin from returning NaN when rounding pushes z
            // slightly out of range.
            if (v.z >= 1)
            {
                return 90;
            }
            else if (v.z <= -1)
            {
                return -90;
            }
            else
            {
                double val = Math.Asin(v.z) * s_toDegrees;
                // Rounding noise near the equator is snapped to exactly 0.
                if (Math.Abs(val) < 1.0e-12)
                {
                    return 0.0;
                }
                return val;
            }
        }

        /// <summary>
        /// Find the longitude within our global coordinates given that Z is sin(theta)
        /// and we're using a spherical ellipsoid.
        /// </summary>
        private static double Longitude(Vector3 v)
        {
            // At the poles the longitude is undefined, so 0 is returned by convention.
            if (v.x == 0 && v.y == 0)
            {
                return 0;
            }

            return Math.Atan2(v.y, v.x) * s_toDegrees;
        }

        /// <summary>
        /// Create an unprojected geography instance from a given projected
        /// geometry instance.
        /// </summary>
        /// <param name="geom">the planar input</param>
        /// <returns>the corresponding geography object</returns>
        public static SqlGeography Unproject(SqlGeometry geom)
        {
            SqlGeographyBuilder builder = new SqlGeographyBuilder();
            // Populate streams the planar shape through this sink, which writes the unprojected
            // result into the builder.
            geom.Populate(new InverseProjection(builder));
            return builder.ConstructedGeography;
        }
    }
}
