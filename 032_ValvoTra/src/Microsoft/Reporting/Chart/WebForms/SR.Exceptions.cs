namespace Microsoft.Reporting.Chart.WebForms
{
    using System;
    using System.Resources;

    /// <summary>
    /// Localized strings manager.
    /// </summary>
	internal partial class SR
	{
        /// <summary>
        /// Returns exception message for "Axis labels interval type is unsuported" 
        /// </summary>
        public static string ExceptionAxisLabelsIntervalTypeUnsupported(string type)
        {
            // Each method here hands a key and the caller's values to SR.Keys.GetString unchanged
            // and returns its result. No method checks, trims or formats its arguments, so a null
            // or empty value reaches GetString as it is.
            return SR.Keys.GetString(SR.Keys.ExceptionAxisLabelsIntervalTypeUnsupported, type);
        }

        /// <summary>
        /// Returns exception message for "SubAxis name not found in axis found in collection"
        /// </summary>
        public static string ExceptionSubAxisNameNotFoundShort(string name)
        {
            return SR.Keys.GetString(SR.Keys.ExceptionSubAxisNameNotFoundShort, name);
        }

        /// <summary>
        /// Returns exception message for "SubAxis name is not unique in axis found in collection"
        /// </summary>
        public static string ExceptionSubAxisNameIsNotUnique(string name)
        {
            return SR.Keys.GetString(SR.Keys.ExceptionSubAxisNameIsNotUnique, name);
        }


        /// <summary>
        /// Returns exception message for "Named image not found in image collection"
        /// </summary>
        public static string ExceptionNamedImageNotFound(string name)
        {
            return SR.Keys.GetString(SR.Keys.ExceptionNamedImageNotFound, name);
        }


        /// <summary>
        /// Returns exception message for "Added named image is not unique in the standard image collection"
        /// </summary>
        public static string ExceptionNamedImageAddedIsNotUnique(string name)
        {
            return SR.Keys.GetString(SR.Keys.ExceptionNamedImageAddedIsNotUnique, name);
        }


        /// <summary>
        /// Returns exception message for "Inserted named image is not unique in the standard image collection"
        /// </summary>
        public static string ExceptionNamedImageInsertedIsNotUnique(string name)
        {
            return SR.Keys.GetString(SR.Keys.ExceptionNamedImageInsertedIsNotUnique, name);
        }


		/// <summary>
		/// Returns exception message for "Legend name is not unique in the standard legend collection"
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionLegendNameIsNotUnique(string name)
		{
			return SR.Keys.GetString(SR.Keys.ExceptionLegendNameIsNotUnique, name);
		}


		/// <summary>
		/// Returns exception message for "Legend name not found in the standard legend collection"
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionLegendNotFound(string name)
		{
			return SR.Keys.GetString(SR.Keys.ExceptionLegendNotFound, name);
		}


		/// <summary>
		/// Returns exception message for "Added legend is not unique in the standard legend collection"
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionLegendAddedIsNotUnique(string name)
		{
			return SR.Keys.GetString(SR.Keys.ExceptionLegendAddedIsNotUnique, name);
		}


		/// <summary>
		/// Returns exception message for "Legend is docked to the chart area which doesn't exist"
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionLegendDockedChartAreaIsMissing(string name)
		{
			return SR.Keys.GetString(SR.Keys.ExceptionLegendDockedChartAreaIsMissing, name);
		}


		/// <summary>
		/// Returns exception message for "Legend is referenced from series but doesn't exist"
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionLegendReferencedInSeriesNotFound(string seriesName, string legendName)
		{
			// The series name goes first and the legend name second. Swapping the arguments at a
			// call site swaps where each name appears in the text.
			return SR.Keys.GetString(SR.Keys.ExceptionLegendReferencedInSeriesNotFound, seriesName, legendName);
		}


		/// <summary>
		/// Returns exception message for "Unknown legend separator type '{0}'"
		/// </summary>
		/// <returns>The legend localized exception message.</returns>
		public static string ExceptionLegendSeparatorTypeUnknown(string type)
		{
			return SR.Keys.GetString(SR.Keys.ExceptionLegendSeparatorTypeUnknown, type);
		}


		/// <summary>
		/// Returns exception message for "Unknown legend cell type '{0}'"
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionLegendCellTypeUnknown(string type)
		{
			return SR.Keys.GetString(SR.Keys.ExceptionLegendCellTypeUnknown, type);
		}


		/// <summary>
		/// Returns exception message for "Legend column already exists in the collection"
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionLegendColumnAlreadyExistsInCollection(string name)
		{
			return SR.Keys.GetString(SR.Keys.ExceptionLegendColumnAlreadyExistsInCollection, name);
		}


		/// <summary>
		/// Returns exception message for "Cell name already exists in the collection"
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionLegendCellNameAlreadyExistsInCollection(string name)
		{
			return SR.Keys.GetString(SR.Keys.ExceptionLegendCellNameAlreadyExistsInCollection, name);
		}


		/// <summary>
		/// Returns exception message for "Cell name not found in the collection"
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionLegendCellNotFound(string name)
		{
			return SR.Keys.GetString(SR.Keys.ExceptionLegendCellNotFound, name);
		}


		/// <summary>
		/// Returns exception message for "Referenced column was not found in the Legend.Columns collection"
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionLegendCellColumnNotFound(string name)
		{
			return SR.Keys.GetString(SR.Keys.ExceptionLegendCellColumnNotFound, name);
		}


		/// <summary>
		/// Returns exception message for "Legend cell column already exists in the cell column collection"
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionLegendCellColumnAlreadyExistsInCollection(string name)
		{
			return SR.Keys.GetString(SR.Keys.ExceptionLegendCellColumnAlreadyExistsInCollection, name);
		}


		/// <summary>
		/// Returns exception message for "Maximum possible number of gradients is exceeded"
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionSvgMaximumGradientsNumberExceeded(string number)
		{
			// The count arrives as a string, so the caller has already turned the number into
			// text. Digit grouping and culture come from that conversion, not from this lookup.
			return SR.Keys.GetString(SR.Keys.ExceptionSvgMaximumGradientsNumberExceeded, number);
		}


		/// <summary>
		/// Returns exception message for "Chart does not support rendering '{0}'"
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionChartWebInteractivityFeatureRenderTypeInvalid(string renderType)
		{
			return SR.Keys.GetString(SR.Keys.ExceptionChartWebInteractivityFeatureRenderTypeInvalid, renderType);
		}


		/// <summary>
		/// Returns exception message for "Chart does not support image type '{0}'"
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionChartWebInteractivityFeatureImageTypeInvalid(string renderType)
		{
			return SR.Keys.GetString(SR.Keys.ExceptionChartWebInteractivityFeatureImageTypeInvalid, renderType);
		}


		/// <summary>
		/// Returns exception message for "Chart area '{0}' referenced in '{1}' chart area does not exist"
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionChartAreaNameReferenceInvalid(string chartArea1, string chartArea2)
		{
			// The first area is the missing one being referenced, and the second is the area that
			// refers to it. Callers must pass them in that order to match the summary's {0} and
			// {1}.
			return SR.Keys.GetString(SR.Keys.ExceptionChartAreaNameReferenceInvalid, chartArea1, chartArea2);
		}


		/// <summary>
		/// Returns exception message for "Object '{0}' is not supported by the CustomEventRegistry"
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionEventManagerUnsupportedType(string name)
		{
			return SR.Keys.GetString(SR.Keys.ExceptionEventManagerUnsupportedType, name);
		}


		/// <summary>
		/// Returns exception message for "Object '{0}' is not supported by the CustomEventRegistry"
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionTraceManagerUnsupportedType(string name)
		{
			return SR.Keys.GetString(SR.Keys.ExceptionTraceManagerUnsupportedType, name);
		}


		/// <summary>
		/// Returns exception message for "Object '{0}' is not supported by the ChartTypeRegistry"
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionChartTypeRegistryUnsupportedType(string name)
		{
			return SR.Keys.GetString(SR.Keys.ExceptionChartTypeRegistryUnsupportedType, name);
		}

		/// <summary>
		/// Returns exception message for "Chart type name '{0}' is not unique"
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionChartTypeNameIsNotUnique(string name)
		{
			return SR.Keys.GetString(SR.Keys.ExceptionChartTypeNameIsNotUnique, name);
		}


		/// <summary>
		/// Returns exception message for "Chart type '{0}' is not registered in ChartTypeRegistry"
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionChartTypeUnknown( string name )
		{
			return SR.Keys.GetString(SR.Keys.ExceptionChartTypeUnknown, name);
		}


		/// <summary>
		/// Returns exception message for "Chart type requires Y values"
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionChartTypeRequiresYValues( string name, string yValues )
		{
			// Both values are passed on in order: the chart type name, then the Y value text.
			return SR.Keys.GetString(SR.Keys.ExceptionChartTypeRequiresYValues, name, yValues);
		}


		
		/// <summary>
		/// Returns exception message for "Chart type supports only primary Y axis"
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionChartTypeSecondaryYAxisUnsupported( string name )
		{
			return SR.Keys.GetString(SR.Keys.ExceptionChartTypeSecondaryYAxisUnsupported, name);
		}


		
		/// <summary>
		/// Returns exception message for "Chart type supports only primary X axis"
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionChartTypeSecondaryXAxisUnsupported( string name )
		{
			return SR.Keys.GetString(SR.Keys.ExceptionChartTypeSecondaryXAxisUnsupported, name);
		}

		
		/// <summary>
		/// Returns exception message for "Chart types '{0}' and '{1}' can not be combined"
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionChartTypeCanNotCombine( string type1, string type2 )
		{
			// The two type names fill the template in the order given. Passing the same name twice
			// still yields a message and is not rejected here.
			return SR.Keys.GetString(SR.Keys.ExceptionChartTypeCanNotCombine, type1, type2);
		}


		/// <summary>
		/// Returns exception message for "Object '{0}' is not supported by the BorderTypeRegistry"
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionBorderTypeRegistryUnsupportedType(string name)
		{
			return SR.Keys.GetString(SR.Keys.ExceptionBorderTypeRegistryUnsupportedType, name);
		}

		/// <summary>
		/// Returns exception message for "Border type name '{0}' is not unique"
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionBorderTypeNameIsNotUnique(string name)
		{
			return SR.Keys.GetString(SR.Keys.ExceptionBorderTypeNameIsNotUnique, name);
		}


		/// <summary>
		/// Returns exception message for "Border type '{0}' is not registered in BorderTypeRegistry"
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionBorderTypeUnknown( string name )
		{
			return SR.Keys.GetString(SR.Keys.ExceptionBorderTypeUnknown, name);
		}


		/// <summary>
		/// Returns exception message for "Object '{0}' is not supported by the ChartSerializer"
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionChartSerializerUnsupportedType(string name)
		{
			return SR.Keys.GetString(SR.Keys.ExceptionChartSerializerUnsupportedType, name);
		}

		
		/// <summary>
		///  Property '{0}' has undefined default constructor
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionChartSerializerDefaultConstructorUndefined(string property)
		{
			return SR.Keys.GetString(SR.Keys.ExceptionChartSerializerDefaultConstructorUndefined, property);
		}


		/// <summary>
		///  Property type '{0}' is unsupported
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionChartSerializerTypeUnsupported(string type)
		{
			return SR.Keys.GetString(SR.Keys.ExceptionChartSerializerTypeUnsupported, type);
		}

		
		/// <summary>
		/// Property '{0}' of '{1}' object does not exist.
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionChartSerializerPropertyNameUnknown(string property, string @object)
		{
			// The property name comes first and the owning object second. @object is only a
			// parameter name, because object is a C# keyword.
			return SR.Keys.GetString(SR.Keys.ExceptionChartSerializerPropertyNameUnknown, property, @object);
		}

		
		/// <summary>
		/// The type '{0}' is unsupported for binary deserialization
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionChartSerializerBinaryTypeUnsupported(string type)
		{
			return SR.Keys.GetString(SR.Keys.ExceptionChartSerializerBinaryTypeUnsupported, type);
		}

		/// <summary>
		/// The duplicate custom property for binary deserialization
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionChartSerializerBinaryHashCodeDuplicate(string anem1, string name2)
		{
			// The two names are forwarded in the order received. Both are needed to show which
			// pair of custom properties collided.
			return SR.Keys.GetString(SR.Keys.ExceptionChartSerializerBinaryHashCodeDuplicate, anem1, name2);
		}

		
		/// <summary>
		/// Deserialization of property '{0}' of '{1}' object failed
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionChartSerializerPropertyNameDeserializationFailed(string property, string @object)
		{
			// The property name comes first and the owning object second, the same order as
			// ExceptionChartSerializerPropertyNameUnknown.
			return SR.Keys.GetString(SR.Keys.ExceptionChartSerializerPropertyNameDeserializationFailed, property, @object);
		}

		
		/// <summary>
		/// Default value of property '{0}' is unsupported type.
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionChartSerializerDefaultValueTypeInvalid(string property)
		{
			return SR.Keys.GetString(SR.Keys.ExceptionChartSerializerDefaultValueTypeInvalid, property);
		}

		
		/// <summary>
		/// Instantiation of '{0}' object failed.
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionChartSerializerObjectTypeFailed(string name)
		{
			return SR.Keys.GetString(SR.Keys.ExceptionChartSerializerObjectTypeFailed, name);
		}


		/// <summary>
		/// Access to non existing Y Values. The '{0}' formula references wrong Y values index. 
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionDataManipulatorYValuesIndexExceeded(string formula)
		{
			return SR.Keys.GetString(SR.Keys.ExceptionDataManipulatorYValuesIndexExceeded, formula);
		}

		
		/// <summary>
		/// Grouping was already defined for formula '{0}'. Only one unique grouping can be specified for a particular formula.
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionDataManipulatorGroupingFormulaAlreadyDefined(string formulaName)
		{
			return SR.Keys.GetString(SR.Keys.ExceptionDataManipulatorGroupingFormulaAlreadyDefined, formulaName);
		}

		
		/// <summary>
		/// Grouping formula '{0}' has unsupported format.
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionDataManipulatorGroupingFormulaFormatInvalid(string formula)
		{
			return SR.Keys.GetString(SR.Keys.ExceptionDataManipulatorGroupingFormulaFormatInvalid, formula);
		}

		
		/// <summary>
		/// Grouping formula name '{0}' is invalid.
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionDataManipulatorGroupingFormulaNameInvalid(string name)
		{
			return SR.Keys.GetString(SR.Keys.ExceptionDataManipulatorGroupingFormulaNameInvalid, name);
		}


		/// <summary>
		/// Object of '{0}' type is not supported by the color converter.
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionColorConverterUnsupportedType(string name)
		{
			return SR.Keys.GetString(SR.Keys.ExceptionColorConverterUnsupportedType, name);
		}


		/// <summary>
		/// Object of '{0}' type is not supported by the chart picture converter.
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionChartPictureUnsupportedType(string name)
		{
			return SR.Keys.GetString(SR.Keys.ExceptionChartPictureUnsupportedType, name);
		}


		/// <summary>
		/// Location '{0}' is not supported.
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionChartLocationNotFound(string location)
		{
			return SR.Keys.GetString(SR.Keys.ExceptionChartLocationNotFound, location);
		}


		/// <summary>
		/// SubAxis name not found - {0}.
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionSubAxisNameNotFound(string name)
		{
			return SR.Keys.GetString(SR.Keys.ExceptionSubAxisNameNotFound, name);
		}


		/// <summary>
		/// SubAxis name already exists in the collection - {0}.
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionSubAxisNameAlreadyExistsInCollection(string name)
		{
			return SR.Keys.GetString(SR.Keys.ExceptionSubAxisNameAlreadyExistsInCollection, name);
		}


		/// <summary>
		/// Title name is not unique in the standard titles collection - {0}.
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionChartTitleSetIsNotUnique(string name)
		{
			return SR.Keys.GetString(SR.Keys.ExceptionChartTitleSetIsNotUnique, name);
		}


		/// <summary>
		/// Added title is not unique in the standard titles collection - {0}.
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionChartTitleAddedIsNotUnique(string name)
		{
			return SR.Keys.GetString(SR.Keys.ExceptionChartTitleAddedIsNotUnique, name);
		}


		/// <summary>
		/// Title is docked to the chart area which doesn't exist - {0}.
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionChartTitleDockedChartAreaIsMissing(string name)
		{
			return SR.Keys.GetString(SR.Keys.ExceptionChartTitleDockedChartAreaIsMissing, name);
		}


		/// <summary>
		/// DataManager doesn't support '{0}' object reference.
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionDataManagerUnsupportedType(string name)
		{
			return SR.Keys.GetString(SR.Keys.ExceptionDataManagerUnsupportedType, name);
		}


		/// <summary>
		/// KeywordsRegistry doesn't support '{0}' object reference.
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionKeywordsRegistryUnsupportedType(string name)
		{
			return SR.Keys.GetString(SR.Keys.ExceptionKeywordsRegistryUnsupportedType, name);
		}

		
		/// <summary>
		/// Object '{0}' is not supported by the CustomAttributesRegistry.
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionCustomAttributesRegistryUnsupportedType(string name)
		{
			return SR.Keys.GetString(SR.Keys.ExceptionCustomAttributesRegistryUnsupportedType, name);
		}

		
		/// <summary>
		/// FormulaModuleName name is not unique in the formula module registry - {0}
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionFormulaModuleNameIsNotUnique(string name)
		{
			return SR.Keys.GetString(SR.Keys.ExceptionFormulaModuleNameIsNotUnique, name);
		}


		/// <summary>
		/// Object '{0}' is not supported by the FormulaModuleRegistry.
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionFormulaModuleRegistryUnsupportedType(string name)
		{
			return SR.Keys.GetString(SR.Keys.ExceptionFormulaModuleRegistryUnsupportedType, name);
		}


		/// <summary>
		/// Unknown Formula module '{0}'.
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionFormulaModuleNameUnknown(string name)
		{
			return SR.Keys.GetString(SR.Keys.ExceptionFormulaModuleNameUnknown, name);
		}


		/// <summary>
		/// Column name not found in data source - {0}.
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionColumnNameNotFound(string name)
		{
			return SR.Keys.GetString(SR.Keys.ExceptionColumnNameNotFound, name);
		}


		/// <summary>
		/// Sorting is not available when property value has no index. Value={0}, CollectionCount={1}.
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionDataPointConverterUnavailableSorting( string value, string count )
		{
			// Value and count are both strings. The caller decides how each number is written, for
			// example "5" and "3" for a value of 5 in a three-item collection.
			return SR.Keys.GetString(SR.Keys.ExceptionDataPointConverterUnavailableSorting, value, count);
		}


		/// <summary>
		/// Number of existing Y Values is different from the supplied new one. Number of values={0}.
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionDataPointYValuesCountMismatch( string count )
		{
			// The count is text that the caller has already formatted. This method does not
			// compare it with anything.
			return SR.Keys.GetString(SR.Keys.ExceptionDataPointYValuesCountMismatch, count);
		}


		/// <summary>
		/// Number of existing Y Values is different from the count of binding values. Number of values={0}.
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionDataPointYValuesBindingCountMismatch( string count )
		{
			return SR.Keys.GetString(SR.Keys.ExceptionDataPointYValuesBindingCountMismatch, count);
		}


		/// <summary>
		/// Number of existing Y Values is different from the count of setting values. Number of values={0}.
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionDataPointYValuesSettingCountMismatch( string count )
		{
			return SR.Keys.GetString(SR.Keys.ExceptionDataPointYValuesSettingCountMismatch, count);
		}


		/// <summary>
		/// Attribute name is not unique in the standard attribute collection - {0}.
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionAttributeNameIsNotUnique(string name)
		{
			return SR.Keys.GetString(SR.Keys.ExceptionAttributeNameIsNotUnique, name);
		}


		/// <summary>
		/// Formula '{0}' received incorrect 'Period' parameter.
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionFormulaInvalidPeriod(string name)
		{
			return SR.Keys.GetString(SR.Keys.ExceptionFormulaInvalidPeriod, name);
		}


		/// <summary>
		/// Formula '{0}' has not enough data points.
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionFormulaNotEnoughDataPoints(string name)
		{
			return SR.Keys.GetString(SR.Keys.ExceptionFormulaNotEnoughDataPoints, name);
		}

		
		/// <summary>
		/// Attribute '{0}' has wrong format. Please see HELP for correct attribute format.
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionKagiAttributeFormatInvalid(string attribute)
		{
			return SR.Keys.GetString(SR.Keys.ExceptionKagiAttributeFormatInvalid, attribute);
		}

		
		/// <summary>
		/// '{0}' attribute value must be between 0% and 50% of chart area size.
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionKagiAttributeOutOfRange(string name)
		{
			return SR.Keys.GetString(SR.Keys.ExceptionKagiAttributeOutOfRange, name);
		}


		/// <summary>
		/// Funnel style '{0}' is unknown.
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionFunnelStyleUnknown(string style)
		{
			return SR.Keys.GetString(SR.Keys.ExceptionFunnelStyleUnknown, style);
		}


		/// <summary>
		/// Error bar type '{0}' is not known.
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionErrorBarTypeInvalid(string type)
		{
			return SR.Keys.GetString(SR.Keys.ExceptionErrorBarTypeInvalid, type);
		}


		/// <summary>
		/// Error bar type format '{0}' is invalid.
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionErrorBarTypeFormatInvalid(string format)
		{
			return SR.Keys.GetString(SR.Keys.ExceptionErrorBarTypeFormatInvalid, format);
		}


		/// <summary>
		/// Chart types {0} can't be used on the same chart.
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionChartCanNotCombine(string name)
		{
			return SR.Keys.GetString(SR.Keys.ExceptionChartCanNotCombine, name);
		}


		/// <summary>
		/// Invalid attribute value {0}, for {1}.
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionCustomAttributeValueInvalid(string value, string name)
		{
			// The value comes before the attribute name, which is the reverse of the other
			// two-argument custom attribute messages. Call sites must follow this order.
			return SR.Keys.GetString(SR.Keys.ExceptionCustomAttributeValueInvalid, value, name);
		}


		/// <summary>
		/// Incorrect attribute value for parameter {0}.
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionCustomAttributeValueInvalid2(string name)
		{
			return SR.Keys.GetString(SR.Keys.ExceptionCustomAttributeValueInvalid2, name);
		}


		/// <summary>
		/// The '{0}' value must be between 0 and 360.
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionCustomAttributeAngleOutOfRange(string name)
		{
			return SR.Keys.GetString(SR.Keys.ExceptionCustomAttributeAngleOutOfRange, name);
		}


		/// <summary>
		/// The '{0}' value must be between 0 (transparent) and 1 (opaque).
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionCustomAttributeIsNotInRange0to1(string name)
		{
			return SR.Keys.GetString(SR.Keys.ExceptionCustomAttributeIsNotInRange0to1, name);
		}


		/// <summary>
		/// The value of '{0}' parameter must be between 0 and 100.
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionCustomAttributeIsNotInRange0to100(string name)
		{
			return SR.Keys.GetString(SR.Keys.ExceptionCustomAttributeIsNotInRange0to100, name);
		}


		/// <summary>
		/// The value of '{0}' parameter must be zero or a positive value.
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionCustomAttributeIsNotLargerThenZiro(string name)
		{
			return SR.Keys.GetString(SR.Keys.ExceptionCustomAttributeIsNotLargerThenZiro, name);
		}


		/// <summary>
		/// The value of '{0}' parameter must be between 0 and 50.
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionCustomAttributeIsNotInRange0to50(string name)
		{
			return SR.Keys.GetString(SR.Keys.ExceptionCustomAttributeIsNotInRange0to50, name);
		}


		/// <summary>
		/// Data Series name not found for {0} attribute: {1}.
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionCustomAttributeSeriesNameNotFound(string attributeName, string seriesName)
		{
			// The attribute name comes first and the series name second.
			return SR.Keys.GetString(SR.Keys.ExceptionCustomAttributeSeriesNameNotFound, attributeName, seriesName);
		}

		/// <summary>
		/// The value of '{0}' parameter must be more then {1}.
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionCustomAttributeMustBeMoreThenValue(string attributeName, string value)
		{
			// The attribute name comes first and the limit second. The limit is passed as text, so
			// it appears exactly as the caller formatted it.
			return SR.Keys.GetString(SR.Keys.ExceptionCustomAttributeMustBeMoreThenValue, attributeName, value);
		}


		/// <summary>
		/// The value of '{0}' parameter must be bigger then {1}.
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionCustomAttributeMustBeBiggerThenValue(string attributeName, string value)
		{
			// The attribute name comes first and the limit second, the same as
			// ExceptionCustomAttributeMustBeMoreThenValue, under a separate key.
			return SR.Keys.GetString(SR.Keys.ExceptionCustomAttributeMustBeBiggerThenValue, attributeName, value);
		}

        /// <summary>
        /// The value of '{0}' parameter must be between {1} and {2}.
        /// </summary>
        /// <returns>The localized exception message.</returns>
        public static string ExceptionCustomAttributeMustBeInRange(string attributeName, string fromValue, string toValue)
        {
            // This is the only three-argument lookup here: the name, then the lower bound, then
            // the upper bound. For example, ("Angle", "0", "360") fills {0}, {1} and {2} in that
            // order.
            return SR.Keys.GetString(SR.Keys.ExceptionCustomAttributeMustBeInRange, attributeName, fromValue, toValue);
        }

		/// <summary>
		/// Unsupported type of '{0}'.
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionCustomAttributeTypeUnsupported(string type)
		{
			return SR.Keys.GetString(SR.Keys.ExceptionCustomAttributeTypeUnsupported, type);
		}


		/// <summary>
		/// The type or maxErrorValue are not defined or incorrect for {0}.
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionCustomAttributeTypeOrMaximumPossibleValueInvalid(string attributeName)
		{
			return SR.Keys.GetString(SR.Keys.ExceptionCustomAttributeTypeOrMaximumPossibleValueInvalid, attributeName);
		}

		
		/// <summary>
		/// The type or minErrorValue are not defined or incorrect for {0}
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionCustomAttributeTypeOrMinimumPossibleValueUnsupported(string name)
		{
			return SR.Keys.GetString(SR.Keys.ExceptionCustomAttributeTypeOrMinimumPossibleValueUnsupported, name);
		}


		/// <summary>
		/// The type or minErrorValue are not defined or incorrect for {0}.
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionCustomAttributeTypeOrMinimumPossibleValueInvalid(string attributeName)
		{
			return SR.Keys.GetString(SR.Keys.ExceptionCustomAttributeTypeOrMinimumPossibleValueInvalid, attributeName);
		}


		/// <summary>
		/// Series '{0}' doesn't belong to the 'DataSeries' collection.
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionFormulaDataSeriesNameNotFoundInCollection(string name)
		{
			return SR.Keys.GetString(SR.Keys.ExceptionFormulaDataSeriesNameNotFoundInCollection, name);
		}


		/// <summary>
		/// Series '{0}' doesn't belong to the collection.
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionFormulaDataSeriesNameNotFound(string name)
		{
			return SR.Keys.GetString(SR.Keys.ExceptionFormulaDataSeriesNameNotFound, name);
		}


		/// <summary>
		/// Source or destination series format for '{0}' data manipulation is invalid.
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionFormulaDataFormatInvalid(string name)
		{
			return SR.Keys.GetString(SR.Keys.ExceptionFormulaDataFormatInvalid, name);
		}


		/// <summary>
		/// Series '{0}' can not be manipulated with series '{1}' because using data from these series is different axes. Use non empty points instead if possible.
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionFormulaDataSeriesAreNotAlignedDifferentXValues(string series1, string series2)
		{
			// Both series names are forwarded in order, and the first fills {0}. The same argument
			// order applies to ExceptionFormulaDataSeriesAreNotAlignedDifferentDataPoints.
			return SR.Keys.GetString(SR.Keys.ExceptionFormulaDataSeriesAreNotAlignedDifferentXValues, series1, series2);
		}

		
		/// <summary>
		/// Series '{0}' can not be manipulated with series '{1}' because number of data point in these series is different.
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionFormulaDataSeriesAreNotAlignedDifferentDataPoints(string series1, string series2)
		{
			return SR.Keys.GetString(SR.Keys.ExceptionFormulaDataSeriesAreNotAlignedDifferentDataPoints, series1, series2);
		}


		/// <summary>
		/// Specified formula '{0}' is not registered.
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionFormulaNotFound(string name)
		{
			return SR.Keys.GetString(SR.Keys.ExceptionFormulaNotFound, name);
		}


		/// <summary>
		/// There are not enough points passed ({0}) for regression calculation.
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionForecastingNotEnoughDataPoints(string minimum)
		{
			// The minimum point count is passed as text that the caller has already formatted.
			return SR.Keys.GetString(SR.Keys.ExceptionForecastingNotEnoughDataPoints, minimum);
		}


		/// <summary>
		/// Command name was not found - {0}.
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionCommandNotFound(string name)
		{
			return SR.Keys.GetString(SR.Keys.ExceptionCommandNotFound, name);
		}


		/// <summary>
		/// Cannot convert client command parameters - '{0}' to COM type.
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionCommandCanNotConvertParams(string text)
		{
			return SR.Keys.GetString(SR.Keys.ExceptionCommandCanNotConvertParams, text);
		}

		
		/// <summary>
		/// AJAX client command contains Series Name that is not deserialized - '{0}'.
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionAjaxSeriesNameCanNotDeserialized(string seriesName)
		{
			return SR.Keys.GetString(SR.Keys.ExceptionAjaxSeriesNameCanNotDeserialized, seriesName);
		}

		
		/// <summary>
		/// Zoomed chart area not found - '{0}'.
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionAjaxZoomAreaNotFound(string areaName)
		{
			return SR.Keys.GetString(SR.Keys.ExceptionAjaxZoomAreaNotFound, areaName);
		}

		
		/// <summary>
		/// Zoomed chart area index not found - '{0}'.
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionAjaxZoomAreaIndexedNotFound(string areaName)
		{
			return SR.Keys.GetString(SR.Keys.ExceptionAjaxZoomAreaIndexedNotFound, areaName);
		}

		
		/// <summary>
		/// ChartArea inner plot positioning is unsupported for series with secondary Y axis - '{0}'.
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionChartAreaZoomSecondaryAxisUnsupported(string seriesName)
		{
			return SR.Keys.GetString(SR.Keys.ExceptionChartAreaZoomSecondaryAxisUnsupported, seriesName);
		}

		
		/// <summary>
		/// ChartHttpHandler resource name not found '{0}'.
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionHttpHandlerResourceNotFound(string resourceName)
		{
			return SR.Keys.GetString(SR.Keys.ExceptionHttpHandlerResourceNotFound, resourceName);
		}

		
		/// <summary>
		/// ChartHttpHandler can not load type '{0}'.
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionHttpHandlerCanNotLoadType(string type)
		{
			return SR.Keys.GetString(SR.Keys.ExceptionHttpHandlerCanNotLoadType, type);
		}

		
		/// <summary>
		/// Object '{0}' doesn't support 'IHttpChartHandler' interface.
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionHttpHandlerImageHandlerInterfaceUnsupported(string name)
		{
			return SR.Keys.GetString(SR.Keys.ExceptionHttpHandlerImageHandlerInterfaceUnsupported, name);
		}

		
		/// <summary>
		/// ChartHttpHandler received unknown parameter: name='{0}', value='{1}'.
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionHttpHandlerParameterUnknown(string name, string value)
		{
			// The parameter name comes first and its received value second. Both are passed
			// through as received, without escaping.
			return SR.Keys.GetString(SR.Keys.ExceptionHttpHandlerParameterUnknown, name, value);
		}

		
		/// <summary>
		/// ChartHttpHandler server directory contains invalid character in its path '{0}'.
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionHttpHandlerTempDirectoryInvalid(string directory)
		{
			return SR.Keys.GetString(SR.Keys.ExceptionHttpHandlerTempDirectoryInvalid, directory);
		}

		
		/// <summary>
		/// ChartHttpHandler server directory is invalid, or can be accessed anymore '{0}'.
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionHttpHandlerTempDirectoryUnaccesible(string directory)
		{
			return SR.Keys.GetString(SR.Keys.ExceptionHttpHandlerTempDirectoryUnaccesible, directory);
		}

		
		/// <summary>
		/// ChartHttpHandler received unsupported '{0}' storage type.
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionHttpHandlerStorageTypeUnsupported(string type)
		{
			return SR.Keys.GetString(SR.Keys.ExceptionHttpHandlerStorageTypeUnsupported, type);
		}

		
		/// <summary>
		/// Can not convert string to zoom interval data: '{0}'.
		/// </summary>
		/// <returns>The localized exception message.</returns>
		public static string ExceptionUtilitiesCanNotConvertStringToZoomIntervalData(string @string)
		{
			// @string is only a parameter name, because string is a C# keyword. The text that
			// failed to convert is passed on unchanged.
			return SR.Keys.GetString(SR.Keys.ExceptionUtilitiesCanNotConvertStringToZoomIntervalData, @string);
		}

		
		/// <summary>
		/// Tool Tip '{0}' caption.
		/// </summary>
		/// <returns>The localized message.</returns>
		public static string ToolTipTitle(string toolTip)
		{
			return SR.Keys.GetString(SR.Keys.ToolTipTitle, toolTip);
		}

		
		/// <summary>
		/// Started sorting data collection in data series "{0}".
		/// </summary>
		/// <returns>The localized message.</returns>
		public static string TraceMessageBeginSortingDataPoints(string seriesName)
		{
			return SR.Keys.GetString(SR.Keys.TraceMessageBeginSortingDataPoints, seriesName);
		}

		
		/// <summary>
		/// Completed sorting data collection in data series "{0}".
		/// </summary>
		/// <returns>The localized message.</returns>
		public static string TraceMessageEndSortingDataPoints(string seriesName)
		{
			return SR.Keys.GetString(SR.Keys.TraceMessageEndSortingDataPoints, seriesName);
		}

		
		/// <summary>
		/// Started preparing data in data series "{0}".
		/// </summary>
		/// <returns>The localized message.</returns>
		public static string TraceMessageBeginPreparingChartDataInSeries(string seriesName)
		{
			return SR.Keys.GetString(SR.Keys.TraceMessageBeginPreparingChartDataInSeries, seriesName);
		}

		
		/// <summary>
		/// Populating data points in data series "{0}".
		/// </summary>
		/// <returns>The localized message.</returns>
		public static string TraceMessagePopulatingSeriesDataPoints(string seriesName)
		{
			return SR.Keys.GetString(SR.Keys.TraceMessagePopulatingSeriesDataPoints, seriesName);
		}


		/// <summary>
		/// Data series "{0}" was populated with {1} data points.
		/// </summary>
		/// <returns>The localized message.</returns>
		public static string TraceMessageSeriesPopulatedWithDataPoints(string seriesName, string dataPointsCount)
		{
			// The series name comes first and the point count second. The count is a string, so
			// the caller controls its formatting, for example "120".
			return SR.Keys.GetString(SR.Keys.TraceMessageSeriesPopulatedWithDataPoints, seriesName, dataPointsCount);
		}


		/// <summary>
		/// Finished preparing data in data series "{0}".
		/// </summary>
		/// <returns>The localized message.</returns>
		public static string TraceMessageEndPreparingChartDataInSeries(string seriesName)
		{
			return SR.Keys.GetString(SR.Keys.TraceMessageEndPreparingChartDataInSeries, seriesName);
		}


		/// <summary>
		/// Chart image files are deleted after specified time.\nCurrent value - {0} minutes.
		/// </summary>
		/// <returns>The localized message.</returns>
		public static string EvenLogMessageChartImageFileTimeToLive(string minutes)
		{
			// The minutes value is passed as text. It only fills the message and has no effect on
			// any timing.
			return SR.Keys.GetString(SR.Keys.EvenLogMessageChartImageFileTimeToLive, minutes);
		}

		
		/// <summary>
		/// Y value index must be between 0 ..{0}.
		/// </summary>
		/// <returns>The localized message.</returns>
		public static string MessageYValueIndexInvalid(string maxIndex)
		{
			// The caller supplies the highest allowed index, not the count of values. With three Y
			// values, pass "2" so the text reads 0 .. 2.
			return SR.Keys.GetString(SR.Keys.MessageYValueIndexInvalid, maxIndex);
		}

		
		/// <summary>
		/// The '{0}' file will be deleted, please confirm.
		/// </summary>
		/// <returns>The localized message.</returns>
		public static string MessageFileWillBeDeletedConfirm(string fileName)
		{
			// The confirmation texts only build the prompt string. Showing the prompt and acting
			// on the answer happen at the call site.
			return SR.Keys.GetString(SR.Keys.MessageFileWillBeDeletedConfirm, fileName);
		}

		
		/// <summary>
		/// The '{0}' series will be deleted, please confirm.
		/// </summary>
		/// <returns>The localized message.</returns>
		public static string MessageSeriesWillBeDeletedConfirm(string seriesName)
		{
			return SR.Keys.GetString(SR.Keys.MessageSeriesWillBeDeletedConfirm, seriesName);
		}


		/// <summary>
		/// The '{0}' chart area will be deleted, please confirm.
		/// </summary>
		/// <returns>The localized message.</returns>
		public static string MessageChartAreaWillBeDeletedConfirm(string chartArea)
		{
			return SR.Keys.GetString(SR.Keys.MessageChartAreaWillBeDeletedConfirm, chartArea);
		}

				
		/// <summary>
		/// Edit '{0}' values.
		/// </summary>
		/// <returns>The localized message.</returns>
		public static string MethodTransactionEdit(string objectName)
		{
			// This text serves as the label of an undo action, and the object name fills the
			// template as given.
			return SR.Keys.GetString(SR.Keys.MethodTransactionEdit, objectName);
		}


		/// <summary>
		/// Removing '{0}' Chart Area.
		/// </summary>
		/// <returns>The localized message.</returns>
		public static string MethodTransactionDeleteChartArea(string areaName)
		{
			return SR.Keys.GetString(SR.Keys.MethodTransactionDeleteChartArea, areaName);
		}

		
		/// <summary>
		/// Action - Configure '{0}' Dots.
		/// </summary>
		/// <returns>The localized message.</returns>
		public static string ActionMethodConfigureDots(string headerName)
		{
			return SR.Keys.GetString(SR.Keys.ActionMethodConfigureDots, headerName);
		}


        /// <summary>
        /// '{0}' point.
        /// </summary>
        /// <returns>The localized message.</returns>
        public static string AnimationTreeNodePointName(string name)
        {
            return SR.Keys.GetString(SR.Keys.AnimationTreeNodePointName, name);
        }


        /// <summary>
        /// '{0}' Series.
        /// </summary>
        /// <returns>The localized message.</returns>
        public static string AnimationTreeNodeSeries(string name)
        {
            return SR.Keys.GetString(SR.Keys.AnimationTreeNodeSeries, name);
        }


        /// <summary>
        /// '{0}' Chart Area.
        /// </summary>
        /// <returns>The localized message.</returns>
        public static string AnimationTreeNodeChartArea(string name)
        {
            return SR.Keys.GetString(SR.Keys.AnimationTreeNodeChartArea, name);
        }


        /// <summary>
        /// '{0}' Title.
        /// </summary>
        /// <returns>The localized message.</returns>
        public static string AnimationTreeNodeTitle(string name)
        {
            return SR.Keys.GetString(SR.Keys.AnimationTreeNodeTitle, name);
        }


        /// <summary>
        /// '{0}' Annotation.
        /// </summary>
        /// <returns>The localized message.</returns>
        public static string AnimationTreeNodeAnnotation(string name)
        {
            return SR.Keys.GetString(SR.Keys.AnimationTreeNodeAnnotation, name);
        }


        /// <summary>
        /// '{0}' Legend.
        /// </summary>
        /// <returns>The localized message.</returns>
        public static string AnimationTreeNodeLegend(string name)
        {
            return SR.Keys.GetString(SR.Keys.AnimationTreeNodeLegend, name);
        }

        /// <summary>
        /// Title '{0}'.
        /// </summary>
        /// <returns>The localized message.</returns>
        public static string AccessibilityTitleName(string name)
        {
            return SR.Keys.GetString(SR.Keys.AccessibilityTitleName, name);
        }

        /// <summary>
        /// Annotation '{0}'.
        /// </summary>
        /// <returns>The localized message.</returns>
        public static string AccessibilityAnnotationName(string name)
        {
            return SR.Keys.GetString(SR.Keys.AccessibilityAnnotationName, name);
        }

        /// <summary>
        /// Legend '{0}'.
        /// </summary>
        /// <returns>The localized message.</returns>
        public static string AccessibilityLegendName(string name)
        {
            return SR.Keys.GetString(SR.Keys.AccessibilityLegendName, name);
        }

        /// <summary>
        /// Series '{0}'.
        /// </summary>
        /// <returns>The localized message.</returns>
        public static string AccessibilitySeriesName(string name)
        {
            return SR.Keys.GetString(SR.Keys.AccessibilitySeriesName, name);
        }

        /// <summary>
        /// Data point '{0}'.
        /// </summary>
        /// <returns>The localized message.</returns>
        public static string AccessibilityDataPointName(int index)
        {
            // Unlike the other methods, this one takes an int, which is passed to GetString as a
            // number rather than as text. The caller decides whether the index starts at 0 or 1,
            // because no adjustment is made here.
            return SR.Keys.GetString(SR.Keys.AccessibilityDataPointName, index);
        }

        /// <summary>
        /// Data point label '{0}'.
        /// </summary>
        /// <returns>The localized message.</returns>
        public static string AccessibilityDataPointLabelName(int index)
        {
            // This takes an int index, the same as AccessibilityDataPointName, and passes it
            // through without adjusting the base.
            return SR.Keys.GetString(SR.Keys.AccessibilityDataPointLabelName, index);
        }

        /// <summary>
        /// Legend titles '{0}'.
        /// </summary>
        /// <returns>The localized message.</returns>
        public static string AccessibilityLegendTitleName(string name)
        {
            return SR.Keys.GetString(SR.Keys.AccessibilityLegendTitleName, name);
        }

        /// <summary>
        /// Chart area '{0}'.
        /// </summary>
        /// <returns>The localized message.</returns>
        public static string AccessibilityChartAreaName(string name)
        {
            return SR.Keys.GetString(SR.Keys.AccessibilityChartAreaName, name);
        }

        /// <summary>
        /// Axis title '{0}'.
        /// </summary>
        /// <returns>The localized message.</returns>
        public static string AccessibilityChartAxisTitleName(string name)
        {
            return SR.Keys.GetString(SR.Keys.AccessibilityChartAxisTitleName, name);
        }

        /// <summary>
        /// Axis major gridlines '{0}'.
        /// </summary>
        /// <returns>The localized message.</returns>
        public static string AccessibilityChartAxisMajorGridlinesName(string name)
        {
            return SR.Keys.GetString(SR.Keys.AccessibilityChartAxisMajorGridlinesName, name);
        }

        /// <summary>
        /// Axis minor gridlines '{0}'.
        /// </summary>
        /// <returns>The localized message.</returns>
        public static string AccessibilityChartAxisMinorGridlinesName(string name)
        {
            // The gridline name methods forward the name as given, the same as the other
            // accessibility names.
            return SR.Keys.GetString(SR.Keys.AccessibilityChartAxisMinorGridlinesName, name);
		}
    }
}
