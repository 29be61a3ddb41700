/*
 * Turns the sink calls of a geometry reader into well-known text on a TextWriter, writing each
 * token as its call arrives instead of building a tree. A Context value tracks the current type,
 * its container, figure counts and ring kind, and these decide brackets, separators and EMPTY.
 * _shapes counts the members of the innermost open collection. The _last fields remember the
 * latest compound-curve vertex so that the next segment's text can repeat it. SetSrid and Finish
 * write nothing.
 */
namespace Microsoft.SqlServer.Types
{
    using System;
    using System.IO;
    using System.Globalization;

    internal class WellKnownTextWriter : GeoDataSink
    {
        private TextWriter _writer;
        private Context _context;
        /// <summary>
        /// Set to 0 when a collection begins, incremented per member, and set to -1 by every
        /// EndGeo, so a finished member leaves it nonzero. For example, a two-member collection
        /// writes "(" and then ", ", and its closing ")" is chosen because _shapes is not 0.
        /// </summary>
        private Int32 _shapes;
        private double _lastX, _lastY;
        private double? _lastZ, _lastM;
        private bool _writePointZM;

        public WellKnownTextWriter(TextWriter writer, bool writePointZM)
        {
            _writer = writer;
            _writePointZM = writePointZM;
            _shapes = 0;
        }

        public void SetSrid(Int32 srid)
        {
            // No-op
        }

        public void BeginGeo(OpenGisType type)
        {
            _context.Begin(type);
            if (OpenGisTypes.IsCollection(_context.Container))
            {
                _writer.Write(_shapes == 0 ? "(" : ", ");
                _shapes++;
            }

            // A member of a multi-type container gets no type name of its own, only its bracketed
            // coordinates.
            if (!OpenGisTypes.IsMultiType(_context.Container))
            {
                _writer.Write(OpenGisTypes.ToString(type));

                if (type != OpenGisType.FullGlobe)
                {
                    _writer.Write(' ');
                }
            }

            if (OpenGisTypes.IsCollection(type))
            {
                _shapes = 0;
            }
        }

        public void BeginFigure(double x, double y, double? z, double? m)
        {
            _context.BeginFigure();
            if (_context.Type == OpenGisType.Polygon)
            {
                _writer.Write(_context.IsFirstFigure ? "(" : ", ");
            }

            _writer.Write('(');
            WritePoint(x, y, z, m);
        }

        public void AddLine(double x, double y, double? z, double? m)
        {
            _writer.Write(", ");
            WritePoint(x, y, z, m);
            _context.AddLine();
        }

        public void AddCircularArc(double x1, double y1, double? z1, double? m1, double x2, double y2, double? z2, double? m2)
        {
            _writer.Write(", ");
            WritePoint(x1, y1, z1, m1);
            _writer.Write(", ");
            WritePoint(x2, y2, z2, m2);
            _context.AddArc();
        }

        /// <summary>
        /// Called before each compound-curve sub-curve's vertices. For every sub-curve after the
        /// first, it closes the previous segment and reopens with the last vertex written, because
        /// the reader sends the shared start only for the first sub-curve. For example, a line
        /// ending at 3 4 followed by an arc gives "), CIRCULARSTRING (3 4".
        /// </summary>
        public void AddSegment(SegmentType type)
        {
            if (!_context.HasFigureStarted) // first ring or first curve within compound curve
            {
                _writer.Write("(");

                if (type == SegmentType.FirstArc)
                {
                    _writer.Write(OpenGisTypes.ToString(OpenGisType.CircularString));
                    _writer.Write(' ');
                }
            }
            else
            {
                _writer.Write("), ");

                if (type == SegmentType.FirstArc)
                {
                    _writer.Write(OpenGisTypes.ToString(OpenGisType.CircularString));
                    _writer.Write(' ');
                }

                _writer.Write('(');

                WritePoint(_lastX, _lastY, _lastZ, _lastM);
            }

            _context.StartSegment();
        }

        /// <summary>
        /// Start reading the curve polygon ring. Exact ring type depend on the FigureAttribute parameter.
        /// </summary>
        /// <param name="type">The type of the exterior/interior ring either (Line, Arc or Curve ) that will be read next.</param>
        public void StartRing(FigureAttributes type)
        {
            // Line rings get no type name; arc and curve rings are prefixed with theirs.
            _writer.Write(_context.Figures == 0 ? "(" : ", ");
            if (type is FigureAttributes.Arc)
            {
                _writer.Write(OpenGisTypes.ToString(OpenGisType.CircularString));
                _writer.Write(' ');
            }
            else if (type is FigureAttributes.Curve)
            {
                _writer.Write(OpenGisTypes.ToString(OpenGisType.CompoundCurve));
                _writer.Write(' ');
            }

            _context.StartRing(type);
        }

        /// <summary>
        /// End reading the single curve polygon ring. 
        /// </summary>
        public void EndFigure()
        {
            // A curve ring has one more bracket open, the one around its segment list, and it
            // closes here together with the last segment's bracket.
            if (_context.CurrentRing is FigureAttributes.Curve)
            {
                _writer.Write(')');
            }

            _context.EndFigure();
            _writer.Write(')');
        }

        public void EndGeo()
        {
            if (_context.Figures > 0)
            {
                if ((_context.Type is OpenGisType.Polygon) || (_context.Type is OpenGisType.CurvePolygon) || (_context.Type is OpenGisType.CompoundCurve))
                {
                    _writer.Write(')');
                }
            }
            // A non-collection with no figures prints EMPTY after its type name; a full globe
            // prints its type name alone.
            if ((_context.Figures == 0) && (!OpenGisTypes.IsCollection(_context.Type)) && (_context.Type != OpenGisType.FullGlobe))
            {
                _writer.Write("EMPTY");
            }

            if (OpenGisTypes.IsCollection(_context.Type))
            {
                _writer.Write(_shapes != 0 ? ")" : "EMPTY");
            }

            _shapes = -1;

            _context.End();
        }

        public void Finish()
        {
            // No-op
        }

        private void WritePoint(double x, double y, double? z, double? m)
        {
            _writer.Write(x.ToString("R", CultureInfo.InvariantCulture));
            _writer.Write(' ');
            _writer.Write(y.ToString("R", CultureInfo.InvariantCulture));

            // When z is missing but m is present, NULL holds z's place so m stays fourth: x=1,
            // y=2, z=null, m=5 prints "1 2 NULL 5".
            if (_writePointZM)
            {
                if (z.HasValue)
                {
                    _writer.Write(' ');
                    _writer.Write(z.Value.ToString("R", CultureInfo.InvariantCulture));
                }
                else if (m.HasValue)
                {
                    _writer.Write(" NULL");
                }

                if (m.HasValue)
                {
                    _writer.Write(' ');
                    _writer.Write(m.Value.ToString("R", CultureInfo.InvariantCulture));
                }
            }

            // Only compound-curve vertices are remembered, for AddSegment to repeat.
            if (_context.Type is OpenGisType.CompoundCurve || (_context.Type is OpenGisType.CurvePolygon && _context.CurrentRing is FigureAttributes.Curve))
            {
                _lastX = x;
                _lastY = y;
                _lastZ = z;
                _lastM = m;
            }
        }
    }
}
