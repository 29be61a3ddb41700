/*
 * Plain value types for geometry data: a point with four coordinates, a segment tagged with a
 * type, a figure holding a point offset and attributes, a shape holding a figure offset, a parent
 * offset and an OpenGIS type, and an ellipsoid's two semi-axes with ratios derived from them. Each
 * constructor only copies its arguments into the matching fields.
 */
using System;

namespace Microsoft.SqlServer.Types;

internal struct PointZM
{
    public System.Double x;
    public System.Double y;
    public System.Double z;
    public System.Double m;

    public PointZM(System.Double X, System.Double Y, System.Double Z, System.Double M)
    {
        this.x = X;
        this.y = Y;
        this.z = Z;
        this.m = M;
    }
}
internal struct Segment
{
    public SegmentType type;

    public Segment(SegmentType Type)
    {
        this.type = Type;
    }
}
[Serializable()]
internal struct Figure
{
    public int pointOffset;
    public FigureAttributes figureAttribute;

    public Figure(int pointOffset, FigureAttributes figureAttribute)
    {
        this.pointOffset = pointOffset;
        this.figureAttribute = figureAttribute;
    }
}
[Serializable()]
internal struct Shape
{
    public int figureOffset;
    public int parentOffset;
    public OpenGisType type;

    public Shape(int figureOffset, int parentOffset, OpenGisType type)
    {
        this.figureOffset = figureOffset;
        this.parentOffset = parentOffset;
        this.type = type;
    }
}
internal struct EllipsoidParameters
{
    public System.Double semi_major;
    public System.Double semi_minor;
    public EllipsoidParameters(System.Double major, System.Double minor)
    {
        this.semi_major = major;
        this.semi_minor = minor;
    }
    /// <summary>
    /// Computes semi_minor over semi_major squared; with major 2 and minor 1 this gives 1/4 = 0.25.
    /// </summary>
    public System.Double GetMinCurvature()
    {
        var a = semi_major;
        return this.semi_minor / (a * a);
    }
    /// <summary>
    /// Swaps the axes of the minimum: major 2, minor 1 gives 2/1 = 2. A zero semi_minor makes this
    /// double division return infinity or NaN instead of throwing.
    /// </summary>
    public System.Double GetMaxCurvature()
    {
        var a = semi_minor;
        return this.semi_major / (a * a);
    }
    public System.Double GetEccentricity()
    {
        return this.semi_minor / this.semi_major;
    }
}
