using System;
using System.Collections;
using System.Data.SqlTypes;
using Microsoft.SqlServer.Server;

namespace Microsoft.SqlServer.Types
{
    /// <summary>
    /// Stores the information that will form a GridCoverage row
    /// </summary>
    internal class GridCell
    {
        /// <summary>
        /// The cell's identifier
        /// </summary>
        public readonly int id;

        /// <summary>
        /// Attribute defines if the cell is on the grid or the boundary of the object
        /// </summary>
        public readonly byte attribute;

        /// <summary>
        /// Represents the grid cell, as empty or non empty, in wkb format
        /// </summary>
        public readonly byte[] wkb;

        /// <summary>
        /// Initializes the gridcell information
        /// </summary>
        /// <param name="id">the id that will be assigned for the cell</param>
        /// <param name="attribute">the attribute of the cell</param>
        /// <param name="wkb">the Well Known Binary geometry representing the cell</param>
        public GridCell(int id, byte attribute, byte[] wkb)
        {
            this.id = id;
            this.attribute = attribute;
            this.wkb = wkb;
        }
    }

    /// <summary>
    /// This class provides methods for spatial grid partitioning of geometries/geographies. 
    /// </summary>
    public class SpatialGridCoverage
    {
        /// <summary>
        /// Splits a valid non null objects into a non crossable rows-by-columns grid of cells and returns
        /// non empty cells as rows. Each row contains information about the cell: 
        /// cell_id, attribute and geometry/geography
        /// The geography object is segmented along latitude-longitude lines.
        /// The resulting grid is a non crossable "grid" only when resulting sub objects are 
        /// of a single type (Point or Line/Polygon).
        /// </summary>
        /// <param name="geometry">The {Geometry} object</param>
        /// <returns>A list of non empty cells in the non crossable grid as: gridCellId, attribute, boundigBox</returns>
        [SqlFunction(FillRowMethodName = "FillRow")]
        public static System.Collections.IEnumerable Planar(SqlGeometry geometry, double rootX,
            double rootY, double maxX, double maxY, int rows, int columns)
        {
            // An empty or inverted box would give zero or negative cell sizes, so it is rejected
            // before any work is done.
            if (maxX <= rootX)
            {
                throw new ArgumentException(System.String.Format(System.Globalization.CultureInfo.InvariantCulture,
                    SpatialRes.StrInvalidBoundingBox, "xmax", "xmin"));
            }
            if (maxY <= rootY)
            {
                throw new ArgumentException(System.String.Format(System.Globalization.CultureInfo.InvariantCulture,
                    SpatialRes.StrInvalidBoundingBox, "ymax", "ymin"));
            }

            // Null or invalid input yields no rows and is never an error.
            if (geometry == null || geometry.IsNull || !geometry.GeoData.GetIsValid())
            {
                return new object[] { };
            }
            if (geometry.STIsEmpty().Value)
            {
                // Empty input still yields one row, the bounding box outline with id 0, so every
                // coverage function behaves the same.
                return new object[] { GetRootCell(rootX, rootY, maxX - rootX, maxY - rootY) };
            }

            return GridCoverage(geometry, rootX, rootY, maxX - rootX, maxY - rootY, rows, columns, false);
        }

        /// <summary>
        /// Splits a valid non null objects into a non crossable rows-by-columns grid of cells and returns
        /// non empty cells as rows. Each row contains information about the cell: 
        /// cell_id, attribute and geometry/geography
        /// The geography object is segmented along latitude-longitude lines.
        /// The resulting grid is a non crossable "grid" only when resulting sub objects are 
        /// of a single type (Point or Line/Polygon).
        /// </summary>
        /// <param name="geography">The {Geography} object</param>
        /// <returns>A list of non empty cells in the non crossable grid as: gridCellId, attribute, boundigBox</returns>
        [SqlFunction(FillRowMethodName = "FillRow")]
        public static System.Collections.IEnumerable Geodetic(SqlGeography geography, int rows, int columns)
        {
            if (geography == null || geography.IsNull || !geography.GeoData.GetIsValid())
            {
                return new object[] { };
            }
            if (geography.STIsEmpty().Value)
            {
                // The geodetic empty case has no planar box to describe, so its root row carries
                // null wkb.
                return new object[] { new GridCell(0, 0, null) };
            }
            // The geography grid covers the whole projected plane, x in [-2^48, 2^48] and y in
            // [-2^49, 2^49], so rows and columns split the projected space rather than latitude
            // and longitude.
            return GridCoverage(geography, -InverseProjection.SizeX / 2, -InverseProjection.SizeY / 2,
                InverseProjection.SizeX, InverseProjection.SizeY, rows, columns, true);
        }

        #region Utilities

        /// <summary>
        /// Splits an object into non crossable grid of rows-by-columns cells, attributing the correspondent id to each.
        /// The resulting grid is a non crossable "grid" only when resulting sub objects are 
        /// of a single type (Point or Line/Polygon).
        /// </summary>
        /// <param name="obj">The {object} instance</param>
        /// <param name="rootX">Minimum bounding box x-coordinate</param>
        /// <param name="rootY">Minimum bounding box y-coordinate</param>
        /// <param name="width">Bounding box width</param>
        /// <param name="height">Bounding box height</param>
        /// <returns>A list of non empty cells in the non crossable grid: CellId, Attribute, GridCell</returns>
        private static System.Collections.IEnumerable GridCoverage(ISqlSpatialGridIndexable obj,
            double rootX, double rootY, double width, double height, int rows, int columns, bool unproject)
        {
            // Both tables are filled by GetGridCoverage and indexed [row, column], with row 0 at
            // rootY.
            bool[,] spillOverTable = new bool[rows, columns];
            bool[,] intersectionTable = new bool[rows, columns];
            int totalIntersections = 0;
            int totalSpillOvers = 0;
            bool noTilesSplit = false;
            bool noTilesSpillover = false;

            obj.GetGridCoverage(true, rootX, rootY, width, height, 0.0, 0.0,
                rows, columns, spillOverTable, intersectionTable,
                out totalIntersections, out totalSpillOvers, out noTilesSplit, out noTilesSpillover);

            // With width 100 and 4 columns, each cell is 25 wide, and cell j begins at rootX +
            // 25*j.
            double cellWidth = width / columns;
            double cellHeight = height / rows;
            for (int i = 0; i < rows; i++)
            {
                for (int j = 0; j < columns; j++)
                {
                    // Only cells flagged as intersected or spilled over produce rows.
                    if (!spillOverTable[i, j] && !intersectionTable[i, j]) continue;

                    SqlGeometry cell = CreateBox(
                        OpenGisGeometryType.Polygon, rootX + j * cellWidth, rootY + i * cellHeight,
                        cellWidth, cellHeight);

                    // Geodetic cells are built as planar boxes and then unprojected, so their
                    // edges come out as arcs with midpoints added by InverseProjection.
                    byte[] cellData = unproject ?
                        InverseProjection.Unproject(cell).STAsBinary().Value :
                        cell.STAsBinary().Value;

                    // Return non empty cells
                    yield return new GridCell(i * columns + j + 1,
                        (byte)(intersectionTable[i, j] ? 2 : (spillOverTable[i, j] && noTilesSpillover) ? 0 : 1),
                        cellData);
                }
            }

            // This is only used for planar input, where the root cell is added when
            // GetGridCoverage reports that no tile was split.
            if (noTilesSplit && !unproject)
            {
                yield return GetRootCell(rootX, rootY, width, height);
            }
        }

        /// <summary>
        /// Root cell, as a degenerate cell, needs to be returned
        /// when the original object was empty.
        /// The root cell is always on the boundary.
        /// This is done for all coverage functions to behave the same
        /// </summary>
        /// <param name="rootX">Minimum bounding box x-coordinate</param>
        /// <param name="rootY">Minimum bounding box y-coordinate</param>
        /// <param name="width">Bounding box width</param>
        /// <param name="height">Bounding box height</param>
        /// <returns>A cell with the bounding box information in point format </returns>
        private static GridCell GetRootCell(double rootX, double rootY, double width, double height)
        {
            // A LineString ring is used rather than a Polygon, giving the degenerate outline
            // described above.
            SqlGeometry cell = CreateBox(OpenGisGeometryType.LineString, rootX, rootY, width, height);
            return new GridCell(0, 0, cell.STAsBinary().Value);
        }

        /// <summary>
        /// Fills the table-valued function row
        /// </summary>
        /// <param name="obj">Object that contains row data</param>
        /// <param name="id">Output param of CELL_ID</param>
        /// <param name="attribute">Output param of ATTRIBUTE</param>
        /// <param name="wkb">Output param of GRID_CELL</param>
        public static void FillRow(Object obj, out Int32 id, out byte attribute, out byte[] wkb)
        {
            // The cast assumes every enumerated row is a GridCell, which holds for both entry
            // points.
            GridCell cell = (GridCell)obj;
            id = cell.id;
            attribute = cell.attribute;
            wkb = cell.wkb;
        }

        /// <summary>
        /// Create a rectangular box from given point and width/height.
        /// </summary>
        /// <param name="type">Type of geometry</param>
        /// <param name="xmin">X coordinate of the box</param>
        /// <param name="ymin">Y coordinate of the box</param>
        /// <param name="width">X extent of the box</param>
        /// <param name="height">Y extent of the box</param>
        /// <returns>A box as SqlGeometry</returns>
        private static SqlGeometry CreateBox(OpenGisGeometryType type, double xmin, double ymin, double width, double height)
        {
            SqlGeometryBuilder builder = new SqlGeometryBuilder();
            // The SRID is 0 because the box lives in the plane, even when it is later unprojected
            // to geography.
            builder.SetSrid(0);
            builder.BeginGeometry(type);
            // The figure starts and ends at (xmin, ymin) so the ring is closed, which a Polygon
            // requires.
            builder.BeginFigure(xmin, ymin);
            builder.AddLine(xmin + width, ymin);
            builder.AddLine(xmin + width, ymin + height);
            builder.AddLine(xmin, ymin + height);
            builder.AddLine(xmin, ymin);
            builder.EndFigure();
            builder.EndGeometry();
            return builder.ConstructedGeometry;
        }

        #endregion
    }
}
