/*
 * Internal read-only pair of a Name string and an untyped Value object.
 */
namespace Microsoft.Reporting;

internal interface IDataSource
{
	string Name { get; }

	object Value { get; }
}
