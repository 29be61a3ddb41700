/*
 * Parses a well-known-binary byte buffer into calls on a GeoDataSink, walking the bytes once with
 * a single cursor, _currentIndex, that every reader helper advances. Read sets the SRID, runs
 * ParseWkb, requires every byte to be consumed and then calls Finish. ParseWkb either checks that
 * the next header names an expected type or, for Unknown, dispatches on whatever type the header
 * names. Collection parsers recurse into ParseWkb once per member, and each geometry is bracketed
 * by BeginGeo and EndGeo. Each header carries its own byte order and Z/M flags, which the point
 * readers use to decide how many doubles to consume per vertex.
 */
namespace Microsoft.SqlServer.Types
{
    using System;
    using System.Data.SqlTypes;
    using System.Globalization;
    using Res = SpatialRes;

    /// <summary>
    /// The well known binary format – is a serialization format of a geography/geometry spatial
    /// type instance as a byte array.
    /// </summary>
    internal class WellKnownBinaryReader
    {
        /// <summary>
        /// The source buffer; it is only read, from position _currentIndex onward.
        /// </summary>
        private readonly SqlBytes _bytes;
        private readonly GeoDataSink _sink;
        /// <summary>
        /// Offset of the next unread byte. It starts at 0 and only moves forward: ReadByte advances
        /// it by one and ReadBytes by the count read. After a successful Read it equals the buffer
        /// length.
        /// </summary>
        private int _currentIndex;

        /// <summary>
        /// The first byte of every geometry header. It is cast from the raw byte without a range
        /// check, and ToMachineEndianess treats any value other than NDR as big endian.
        /// </summary>
        internal enum ByteOrder
        {
            XDR = 0,    // Big endian
            NDR = 1     // Little endian
        };

        /// <summary>
        /// ReadType shifts codes from 1000001 to 1000003 so that 1000001 becomes CircularString and
        /// the next two become the two enum values that follow it. Codes in this range never carry
        /// Z or M.
        /// </summary>
        private const UInt32 MinAlternativeWKBTypeValue = 1000001;
        private const UInt32 MaxAlternativeWKBTypeValue = 1000003;
        /// <summary>
        /// Offsets added to a base type code to flag extra ordinates: base+1000 carries Z,
        /// base+2000 carries M and base+3000 carries both. ReadType subtracts them back out.
        /// </summary>
        private const UInt32 ZRange = 1000;
        private const UInt32 MRange = 2000;
        private const UInt32 ZMRange = 3000;

        public WellKnownBinaryReader(SqlBytes bytes, GeoDataSink sink)
        {
            // An absent or empty buffer cannot hold even the byte-order byte, so it is rejected up
            // front with the generic WKB error.
            if (bytes == null || bytes.IsNull || bytes.Length == 0)
            {
                throw new FormatException(Res.StrGenericWKBError);
            }

            _bytes = bytes;
            _sink = sink;
        }

        /// <summary>
        /// Parses one geometry, expecting the given top-level type, or any type when Unknown is
        /// passed. The SRID reaches the sink before any geometry call, and Finish is only sent
        /// after the whole buffer has parsed; an exception leaves the sink without Finish.
        /// </summary>
        public void Read(OpenGisType type, int srid)
        {
            _sink.SetSrid(srid);
            ParseWkb(type);

            // Check that the WKB is complete
            if (_currentIndex < _bytes.Length)
            {
                // Trailing bytes after a complete geometry fail here rather than being ignored:
                // for example, a 21-byte 2D point (1 order byte + 4 type bytes + 16 coordinate
                // bytes) followed by one extra byte.
                throw new FormatException(Res.StrGenericWKBError);
            }

            _sink.Finish();
        }

        /// <summary>
        /// Reads one geometry starting at _currentIndex. With a concrete type, the header must name
        /// that type or ReadHeader throws. With Unknown, the header decides which parser runs,
        /// which is how the mixed-type members of a GeometryCollection are read.
        /// </summary>
        private void ParseWkb(OpenGisType type)
        {
            switch (type)
            {
                case OpenGisType.Unknown:
                    ByteOrder byteOrder = (ByteOrder)ReadByte();
                    bool readZ;
                    bool readM;
                    // The Z/M flags come from the type code's range, so a code such as 1001 yields
                    // readZ true and is reduced to 1 before this switch.
                    OpenGisType concreteType = ReadType(byteOrder, out readZ, out readM);
                    switch (concreteType)
                    {
                        case OpenGisType.Point:
                            ParseWkbPointWithoutHeader(byteOrder, readZ, readM);
                            break;
                        case OpenGisType.LineString:
                            ParseWkbLineStringWithoutHeader(byteOrder, readZ, readM);
                            break;
                        case OpenGisType.Polygon:
                            ParseWkbPolygonWithoutHeader(byteOrder, readZ, readM);
                            break;
                        // Multi types and collections are not given the flags, because each member
                        // carries its own header, which is read again inside the recursive
                        // ParseWkb call.
                        case OpenGisType.MultiPoint:
                            ParseWkbMultiPointWithoutHeader(byteOrder);
                            break;
                        case OpenGisType.MultiLineString:
                            ParseWkbMultiLineStringWithoutHeader(byteOrder);
                            break;
                        case OpenGisType.MultiPolygon:
                            ParseWkbMultiPolygonWithoutHeader(byteOrder);
                            break;
                        case OpenGisType.GeometryCollection:
                            ParseWkbGeometryCollectionWithoutHeader(byteOrder);
                            break;
                        case OpenGisType.CircularString:
                            ParseWkbCircularStringWithoutHeader(byteOrder, readZ, readM);
                            break;
                        case OpenGisType.CompoundCurve:
                            ParseWkbCompoundCurveWithoutHeader(byteOrder, readZ, readM);
                            break;
                        case OpenGisType.CurvePolygon:
                            ParseWkbCurvePolygonWithoutHeader(byteOrder, readZ, readM);
                            break;
                        case OpenGisType.FullGlobe:
                            ParseWkbFullGlobeWithoutHeader(byteOrder);
                            break;
                        // Codes with no parser here are rejected, including codes ReadType passed
                        // through unchanged.
                        default:
                            throw new FormatException(Res.StrGenericWKBError);
                    }
                    break;

                case OpenGisType.Point:
                    // For concrete types the caller already knows the type, so the header is read
                    // only to validate it and to obtain the byte order and Z/M flags.
                    bool readPointZ, readPointM;
                    ByteOrder pointByteOrder = ReadHeader(OpenGisType.Point, out readPointZ, out readPointM);
                    ParseWkbPointWithoutHeader(pointByteOrder, readPointZ, readPointM);
                    break;

                case OpenGisType.LineString:
                    bool readLineStringZ, readLineStringM;
                    ByteOrder lineStringByteOrder = ReadHeader(OpenGisType.LineString, out readLineStringZ, out readLineStringM);
                    ParseWkbLineStringWithoutHeader(lineStringByteOrder, readLineStringZ, readLineStringM);
                    break;

                case OpenGisType.Polygon:
                    bool readPolygonZ, readPolygonM;
                    ByteOrder polygonByteOrder = ReadHeader(OpenGisType.Polygon, out readPolygonZ, out readPolygonM);
                    ParseWkbPolygonWithoutHeader(polygonByteOrder, readPolygonZ, readPolygonM);
                    break;

                case OpenGisType.MultiPoint:
                    // The Z/M flags of a multi-type header are read but not passed on, since the
                    // member headers supply their own.
                    bool readMultiPointZ, readMultiPointM;
                    ByteOrder multiPointByteOrder = ReadHeader(OpenGisType.MultiPoint, out readMultiPointZ, out readMultiPointM);
                    ParseWkbMultiPointWithoutHeader(multiPointByteOrder);
                    break;

                case OpenGisType.MultiLineString:
                    bool readMultiLineStringZ, readMultiLineStringM;
                    ByteOrder multiLineStringByteOrder = ReadHeader(OpenGisType.MultiLineString, out readMultiLineStringZ, out readMultiLineStringM);
                    ParseWkbMultiLineStringWithoutHeader(multiLineStringByteOrder);
                    break;

                case OpenGisType.MultiPolygon:
                    bool readMultiPolygonZ, readMultiPolygonM;
                    ByteOrder multiPolygonByteOrder = ReadHeader(OpenGisType.MultiPolygon, out readMultiPolygonZ, out readMultiPolygonM);
                    ParseWkbMultiPolygonWithoutHeader(multiPolygonByteOrder);
                    break;

                case OpenGisType.GeometryCollection:
                    bool readGeometryCollectionZ, readGeometryCollectionM;
                    ByteOrder geometryCollectionByteOrder = ReadHeader(OpenGisType.GeometryCollection, out readGeometryCollectionZ, out readGeometryCollectionM);
                    ParseWkbGeometryCollectionWithoutHeader(geometryCollectionByteOrder);
                    break;

                case OpenGisType.CircularString:
                    bool readCircularStringZ, readCircularStringM;
                    ByteOrder circularStringByteOrder = ReadHeader(OpenGisType.CircularString, out readCircularStringZ, out readCircularStringM);
                    ParseWkbCircularStringWithoutHeader(circularStringByteOrder, readCircularStringZ, readCircularStringM);
                    break;

                case OpenGisType.CompoundCurve:
                    bool readCompoundCurveZ, readCompoundCurveM;
                    ByteOrder compoundCurveByteOrder = ReadHeader(OpenGisType.CompoundCurve, out readCompoundCurveZ, out readCompoundCurveM);
                    ParseWkbCompoundCurveWithoutHeader(compoundCurveByteOrder, readCompoundCurveZ, readCompoundCurveM);
                    break;

                case OpenGisType.CurvePolygon:
                    bool readCurvePolygonZ, readCurvePolygonM;
                    ByteOrder curvePolygonByteOrder = ReadHeader(OpenGisType.CurvePolygon, out readCurvePolygonZ, out readCurvePolygonM);
                    ParseWkbCurvePolygonWithoutHeader(curvePolygonByteOrder, readCurvePolygonZ, readCurvePolygonM);
                    break;

                case OpenGisType.FullGlobe:
                    bool readFullGlobeZ, readFullGlobeM;
                    ByteOrder fullGlobeByteOrder = ReadHeader(OpenGisType.FullGlobe, out readFullGlobeZ, out readFullGlobeM);
                    ParseWkbFullGlobeWithoutHeader(fullGlobeByteOrder);
                    break;
            }
        }

        /// <summary>
        /// Emits a one-vertex figure: the point's coordinates start the figure, which is ended
        /// straight away.
        /// </summary>
        private void ParseWkbPointWithoutHeader(ByteOrder byteOrder, bool readZ, bool readM)
        {
            _sink.BeginGeo(OpenGisType.Point);
            ReadFirstPoint(byteOrder, readZ, readM);
            _sink.EndFigure();
            _sink.EndGeo();
        }

        private void ParseWkbLineStringWithoutHeader(ByteOrder byteOrder, bool readZ, bool readM)
        {
            _sink.BeginGeo(OpenGisType.LineString);
            // A zero count leaves the line string with no figure at all. An empty polygon ring
            // differs: ReadLinearRing still turns it into a figure.
            UInt32 numPoints = ReadUInt32(byteOrder);
            if (numPoints > 0)
            {
                ReadLineStringPoints(byteOrder, numPoints, readZ, readM);
            }
            _sink.EndGeo();
        }

        private void ParseWkbPolygonWithoutHeader(ByteOrder byteOrder, bool readZ, bool readM)
        {
            _sink.BeginGeo(OpenGisType.Polygon);
            UInt32 numRings = ReadUInt32(byteOrder);

            // Rings here are a point count followed by vertices, with no header of their own, so
            // every ring uses the polygon's byte order and Z/M flags.
            for (UInt32 i = 1; i <= numRings; i++)
            {
                ReadLinearRing(byteOrder, readZ, readM);
            }
            _sink.EndGeo();
        }

        private void ParseWkbMultiPointWithoutHeader(ByteOrder byteOrder)
        {
            _sink.BeginGeo(OpenGisType.MultiPoint);
            UInt32 numPoints = ReadUInt32(byteOrder);

            // Each member is a complete WKB point with its own header; a member of another type
            // fails ReadHeader's check.
            for (UInt32 i = 0; i < numPoints; i++)
            {
                ParseWkb(OpenGisType.Point);
            }
            _sink.EndGeo();
        }

        private void ParseWkbMultiLineStringWithoutHeader(ByteOrder byteOrder)
        {
            _sink.BeginGeo(OpenGisType.MultiLineString);
            UInt32 numLineStrings = ReadUInt32(byteOrder);

            for (UInt32 i = 0; i < numLineStrings; i++)
            {
                ParseWkb(OpenGisType.LineString);
            }
            _sink.EndGeo();
        }

        private void ParseWkbMultiPolygonWithoutHeader(ByteOrder byteOrder)
        {
            _sink.BeginGeo(OpenGisType.MultiPolygon);
            UInt32 numPolygons = ReadUInt32(byteOrder);

            for (UInt32 i = 0; i < numPolygons; i++)
            {
                ParseWkb(OpenGisType.Polygon);
            }
            _sink.EndGeo();
        }

        private void ParseWkbGeometryCollectionWithoutHeader(ByteOrder byteOrder)
        {
            _sink.BeginGeo(OpenGisType.GeometryCollection);
            UInt32 numGeoInstances = ReadUInt32(byteOrder);

            for (UInt32 i = 0; i < numGeoInstances; i++)
            {
                // Members may be of any type, including nested collections, so each is parsed as
                // Unknown.
                ParseWkb(OpenGisType.Unknown);
            }
            _sink.EndGeo();
        }

        /// <summary>
        /// A full globe has nothing after its header; only the Begin/End pair is sent.
        /// </summary>
        private void ParseWkbFullGlobeWithoutHeader(ByteOrder byteOrder)
        {
            _sink.BeginGeo(OpenGisType.FullGlobe);
            _sink.EndGeo();
        }

        private void ParseWkbCircularStringWithoutHeader(ByteOrder byteOrder, bool readZ, bool readM)
        {
            _sink.BeginGeo(OpenGisType.CircularString);
            // As with line strings, zero points produce no figure.
            UInt32 numPoints = ReadUInt32(byteOrder);
            if (numPoints > 0)
            {
                ReadCircularStringPoints(byteOrder, numPoints, readZ, readM);
            }
            _sink.EndGeo();
        }

        private void ParseWkbCompoundCurveWithoutHeader(ByteOrder byteOrder, bool readZ, bool readM)
        {
            _sink.BeginGeo(OpenGisType.CompoundCurve);
            // This count is of sub-curves, not points; zero gives an empty compound curve with no
            // figure.
            UInt32 numSubCurves = ReadUInt32(byteOrder);
            if (numSubCurves > 0)
            {
                ReadCompoundCurve(byteOrder, numSubCurves, readZ, readM);
            }
            _sink.EndGeo();
        }

        private void ParseWkbCurvePolygonWithoutHeader(ByteOrder byteOrder, bool readZ, bool readM)
        {
            _sink.BeginGeo(OpenGisType.CurvePolygon);
            UInt32 numRings = ReadUInt32(byteOrder);

            // Unlike plain polygon rings, each curve-polygon ring starts with its own byte order
            // and type code, so the parameters are overwritten for every ring. StartRing tells the
            // sink which kind of ring follows before any of its points arrive.
            for (UInt32 i = 1; i <= numRings; i++)
            {
                byteOrder = (ByteOrder)ReadByte();
                OpenGisType concreteType = ReadType(byteOrder, out readZ, out readM);
                switch (concreteType)
                {
                    case OpenGisType.LineString:
                        _sink.StartRing(FigureAttributes.Line);
                        ReadLinearRing(byteOrder, readZ, readM);
                        break;
                    case OpenGisType.CircularString:
                        _sink.StartRing(FigureAttributes.Arc);
                        ReadArcRing(byteOrder, readZ, readM);
                        break;
                    case OpenGisType.CompoundCurve:
                        _sink.StartRing(FigureAttributes.Curve);
                        ReadCurveRing(byteOrder, readZ, readM);
                        break;
                    default:
                        throw new FormatException(Res.StrGenericWKBError);
                }
            }
            _sink.EndGeo();
        }

        /// <summary>
        /// Read the first point of linestring reads a point with x and y ordinates as per WKB specification 
        /// followed by space for z and m dimensions (if present) in that order.
        /// </summary>
        private void ReadFirstPoint(ByteOrder byteOrder, bool readZ, bool readM)
        {
            // C# evaluates arguments left to right, so the stream order is kept: x, y, then z when
            // flagged, then m when flagged.
            _sink.BeginFigure(
                ReadDouble(byteOrder),
                ReadDouble(byteOrder),
                readZ ? ReadOptDouble(byteOrder) : null,
                readM ? ReadOptDouble(byteOrder) : null
            );
        }

        /// <summary>
        /// Read the any point other than the first point reads the double[] which is ordered as x, y, optional z
        /// and m dimensions present in that order.
        /// </summary>
        private void ReadNextPoint(ByteOrder byteOrder, bool readZ, bool readM)
        {
            _sink.AddLine(
                ReadDouble(byteOrder),
                ReadDouble(byteOrder),
                readZ ? ReadOptDouble(byteOrder) : null,
                readM ? ReadOptDouble(byteOrder) : null
            );
        }

        /// <summary>
        /// Read the arc points other than the first point reads the each circular arc as follows 
        /// (x1, y1, z1, m1, x2, y2, x3, y3, z3, m3) where second point (x, y, z, m) is on the arc
        /// and the third point is the finish point.
        /// </summary>
        private void ReadNextArc(ByteOrder byteOrder, bool readZ, bool readM)
        {
            // Consumes two vertices: the first lies on the arc, and the second ends it and becomes
            // the start of the next arc.
            _sink.AddCircularArc(
                ReadDouble(byteOrder),
                ReadDouble(byteOrder),
                readZ ? ReadOptDouble(byteOrder) : null,
                readM ? ReadOptDouble(byteOrder) : null,
                ReadDouble(byteOrder),
                ReadDouble(byteOrder),
                readZ ? ReadOptDouble(byteOrder) : null,
                readM ? ReadOptDouble(byteOrder) : null
            );
        }

        /// <summary>
        /// Read the ring: The first uint32 represents the number of points. 
        /// Could contain just one point in case of empty linear ring.
        /// </summary>
        private void ReadLinearRing(ByteOrder byteOrder, bool readZ, bool readM)
        {
            UInt32 numPoints = ReadUInt32(byteOrder);
            // An empty ring still sends a Begin/End figure pair at 0,0 with no Z or M, so the sink
            // receives one figure per ring even when a ring has no points.
            if (numPoints == 0)
            {
                _sink.BeginFigure(0, 0, null, null);
                _sink.EndFigure();
                return;
            }
            ReadLineStringPoints(byteOrder, numPoints, readZ, readM);
        }

        /// <summary>
        /// Read the LineString Points: Points arranged according to the WKB specification 
        /// followed by space for z and m dimensions (if present) in that order.
        /// </summary>
        private void ReadLineStringPoints(ByteOrder byteOrder, UInt32 cPoints, bool readZ, bool readM)
        {
            ReadFirstPoint(byteOrder, readZ, readM);
            // The first vertex starts the figure and each of the remaining cPoints-1 vertices adds
            // a line; for example, 4 points give one BeginFigure and three AddLine calls.
            for (UInt32 i = 1; i < cPoints; i++)
            {
                ReadNextPoint(byteOrder, readZ, readM);
            }
            _sink.EndFigure();
        }

        /// <summary>
        /// Read the arc ring: the first uint32 represents the number of points. 
        /// Could contain one point to represent an Empty circular arc
        /// </summary>
        private void ReadArcRing(ByteOrder byteOrder, bool readZ, bool readM)
        {
            UInt32 numPoints = ReadUInt32(byteOrder);
            if (numPoints == 0)
            {
                _sink.BeginFigure(0, 0, null, null);
                _sink.EndFigure();
                return;
            }

            ReadCircularStringPoints(byteOrder, numPoints, readZ, readM);
        }

        /// <summary>
        /// Read the CircularString Points: The first point is read according to the WKB specification. 
        /// Followed by series of three points where the second point is on the arc and the third point
        /// is the end to the circular arc, the end point is also the first point of next arc.
        /// </summary>
        private void ReadCircularStringPoints(ByteOrder byteOrder, UInt32 cPoints, bool readZ, bool readM)
        {
            ReadFirstPoint(byteOrder, readZ, readM);
            // i counts the vertices already read, and each arc consumes two; for example, 5 points
            // give the first point plus arcs at i = 1 and i = 3.
            for (UInt32 i = 1; i < cPoints; i += 2)
            {
                ReadNextArc(byteOrder, readZ, readM);
            }
            _sink.EndFigure();
        }

        /// <summary>
        /// Read the Curve ring: the first uint32 represents the number of sub curves. 
        /// Could contain zero to represent an Empty curve.
        /// </summary>
        private void ReadCurveRing(ByteOrder byteOrder, bool readZ, bool readM)
        {
            // The count read here is of sub-curves and is handed straight to ReadCompoundCurve.
            UInt32 numPoints = ReadUInt32(byteOrder);
            if (numPoints == 0)
            {
                _sink.BeginFigure(0, 0, null, null);
                _sink.EndFigure();
                return;
            }

            ReadCompoundCurve(byteOrder, numPoints, readZ, readM);
        }

        /// <summary>
        /// Emits a whole compound curve as a single figure. Every sub-curve has its own byte order
        /// and a LineString or CircularString header. Each must start exactly where the previous
        /// one ended. That shared start vertex is read and checked every time, but only the first
        /// sub-curve sends it to the sink; later ones continue the same figure.
        /// </summary>
        private void ReadCompoundCurve(ByteOrder byteOrder, UInt32 cSubCurves, bool readZ, bool readM)
        {
            // The last vertex sent, kept so that the next sub-curve's start can be compared with
            // it.
            double lastX = 0;
            double lastY = 0;
            double? lastZ = null;
            double? lastM = null;
            bool isArc;

            for (UInt32 i = 0; i < cSubCurves; i++)
            {
                byteOrder = (ByteOrder)ReadByte();
                // ReadIsArcHeader also announces the segment kind to the sink before any of that
                // sub-curve's vertices.
                isArc = ReadIsArcHeader(byteOrder, out readZ, out readM);

                UInt32 cPoints = ReadUInt32(byteOrder);
                // A sub-curve needs its start vertex and at least one more.
                if (cPoints < 2)
                {
                    throw new FormatException(Res.StrGenericWKBError);
                }

                double x1 = ReadDouble(byteOrder);
                double y1 = ReadDouble(byteOrder);
                double? z1 = readZ ? ReadOptDouble(byteOrder) : null;
                double? m1 = readM ? ReadOptDouble(byteOrder) : null;

                if (i == 0)
                {
                    _sink.BeginFigure(x1, y1, z1, m1);
                    lastX = x1;
                    lastY = y1;
                    lastZ = z1;
                    lastM = m1;
                }
                else if (x1 != lastX || y1 != lastY || z1 != lastZ || m1 != lastM)
                {
                    throw new FormatException(Res.StrCompoundCurveMismatch);
                }

                // j counts the vertices consumed, including the shared start. A line segment
                // consumes one per pass and an arc two, so a 3-point arc sub-curve runs a single
                // pass and ends with j = 3.
                for (UInt32 j = 1; j < cPoints; )
                {
                    double x2 = ReadDouble(byteOrder);
                    double y2 = ReadDouble(byteOrder);
                    double? z2 = readZ ? ReadOptDouble(byteOrder) : null;
                    double? m2 = readM ? ReadOptDouble(byteOrder) : null;
                    j++;

                    if (isArc)
                    {
                        double x3 = ReadDouble(byteOrder);
                        double y3 = ReadDouble(byteOrder);
                        double? z3 = readZ ? ReadOptDouble(byteOrder) : null;
                        double? m3 = readM ? ReadOptDouble(byteOrder) : null;
                        j++;

                        lastX = x3;
                        lastY = y3;
                        lastZ = z3;
                        lastM = m3;

                        _sink.AddCircularArc(x2, y2, z2, m2, x3, y3, z3, m3);
                    }
                    else
                    {
                        lastX = x2;
                        lastY = y2;
                        lastZ = z2;
                        lastM = m2;

                        _sink.AddLine(x2, y2, z2, m2);
                    }
                }
            }
            _sink.EndFigure();
        }

        /// <summary>
        /// Reads a geometry's byte order and type code and requires the type to match the expected
        /// one; the Z/M flags go back to the caller.
        /// </summary>
        private ByteOrder ReadHeader(OpenGisType geoTypeExpected, out bool readZ, out bool readM)
        {
            ByteOrder byteOrder = (ByteOrder)ReadByte();
            OpenGisType geoTypeActual = ReadType(byteOrder, out readZ, out readM);

            if (geoTypeActual != geoTypeExpected)
            {
                throw new FormatException(Res.StrGenericWKBError);
            }
            return byteOrder;
        }

        /// <summary>
        /// Read the header and verify that it is either a LineString or a CircularString
        /// </summary>
        private bool ReadIsArcHeader(ByteOrder byteOrder, out bool readZ, out bool readM)
        {
            OpenGisType geoTypeActual = ReadType(byteOrder, out readZ, out readM);

            if (geoTypeActual == OpenGisType.LineString)
            {
                _sink.AddSegment(SegmentType.FirstLine);
            }
            else if (geoTypeActual == OpenGisType.CircularString)
            {
                _sink.AddSegment(SegmentType.FirstArc);
            }
            else
            {
                throw new FormatException(Res.StrGenericWKBError);
            }

            return geoTypeActual == OpenGisType.CircularString;
        }

        private byte ReadByte()
        {
            return _bytes[_currentIndex++];
        }

        private UInt32 ReadUInt32(ByteOrder byteOrder)
        {
            // BitConverter reads in the machine's byte order, and ReadBytes has already put the
            // four bytes into that order.
            byte[] buffer = ReadBytes(4, byteOrder);
            return BitConverter.ToUInt32(buffer, 0);
        }

        private double ReadDouble(ByteOrder byteOrder)
        {
            byte[] bytes = ReadBytes(8, byteOrder);
            return BitConverter.ToDouble(bytes, 0);
        }

        /// <summary>
        /// A NaN ordinate becomes null, meaning a missing Z or M; X and Y go through ReadDouble and
        /// keep NaN.
        /// </summary>
        private double? ReadOptDouble(ByteOrder byteOrder)
        {
            double val = ReadDouble(byteOrder);
            if (Double.IsNaN(val))
            {
                return null;
            }

            return val;
        }

        private byte[] ReadBytes(Int32 n, ByteOrder byteOrder)
        {
            byte[] buffer = new byte[n];
            // SqlBytes.Read returns how many bytes it copied. Fewer than n means the buffer ended
            // early, so the method throws before the cursor moves.
            long cBytesRead = _bytes.Read(_currentIndex, buffer, 0, buffer.Length);

            // Check that the n bytes are read
            if (cBytesRead != buffer.Length)
            {
                throw new FormatException(
                    string.Format(CultureInfo.InvariantCulture, Res.StrUnexpectedEndOfInput));
            }
            _currentIndex += n;
            ToMachineEndianess(buffer, byteOrder);

            return buffer;
        }

        /// <summary>
        /// Splits a type code into a base type and Z/M flags. Ranges are tested from the
        /// alternative numbering down: 3001 gives Z, M and base 1; 2001 gives M only; 1001 gives Z
        /// only. Codes below 1000, and those from 4000 up outside the alternative range, pass
        /// through unchanged with no flags.
        /// </summary>
        private OpenGisType ReadType(ByteOrder byteOrder, out bool readZ, out bool readM)
        {
            // Read uint32 type
            UInt32 type = ReadUInt32(byteOrder);

            if (MinAlternativeWKBTypeValue <= type && type <= MaxAlternativeWKBTypeValue)
            {
                // The arithmetic is unsigned; the amount subtracted is 1000001 minus the
                // CircularString value, so 1000001 maps to CircularString itself.
                type -= MinAlternativeWKBTypeValue - (UInt32)OpenGisType.CircularString;
                readZ = false;
                readM = false;
            }
            else if (ZMRange <= type && type < 4000)
            {
                readZ = true;
                readM = true;
                type -= ZMRange;
            }
            else if (MRange <= type && type < ZMRange)
            {
                readZ = false;
                readM = true;
                type -= MRange;
            }
            else if (ZRange <= type && type < MRange)
            {
                readZ = true;
                readM = false;
                type -= ZRange;
            }
            else
            {
                readZ = false;
                readM = false;
            }

            return (OpenGisType)type;
        }

        /// <summary>
        /// Reverses the buffer in place when the data's byte order differs from the machine's; on a
        /// little-endian machine reading XDR, bytes 01 02 03 04 become 04 03 02 01.
        /// </summary>
        private static void ToMachineEndianess(byte[] buffer, ByteOrder byteOrder)
        {
            if ((byteOrder == ByteOrder.NDR) != BitConverter.IsLittleEndian)
            {
                for (int i = 0; i < buffer.Length / 2; i++)
                {
                    byte tmp = buffer[i];
                    buffer[i] = buffer[(buffer.Length - 1) - i];
                    buffer[(buffer.Length - 1) - i] = tmp;
                }
            }
        }
    }
}
