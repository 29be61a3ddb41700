using System.Resources;

namespace Microsoft.Reporting.Chart.WebForms
{
	internal partial class SR
	{

		public static string DescriptionAttributeChartEvent_Customize
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeChartEvent_Customize");
			}
		}

		public static string DescriptionAttributeInPopulation
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeInPopulation");
			}
		}

		public static string DescriptionAttributeDuration
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeDuration");
			}
		}

		public static string DescriptionAttributeChartMirror_TitlePlacement
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeChartMirror_TitlePlacement");
			}
		}

		public static string DescriptionAttributeEnableImage
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeEnableImage");
			}
		}

		public static string DescriptionAttributeCommand_Toggled
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCommand_Toggled");
			}
		}

		public static string DescriptionAttributeImageAnnotation_ImageAnnotation
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeImageAnnotation_ImageAnnotation");
			}
		}

		public static string DescriptionAttributeAxisDataView_SmallScrollSize
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeAxisDataView_SmallScrollSize");
			}
		}

		public static string DescriptionAttributeAxisScaleSegment_Interval
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeAxisScaleSegment_Interval");
			}
		}

		public static string DescriptionAttributeCursor_Interval
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCursor_Interval");
			}
		}

		public static string DescriptionAttributeInterval4
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeInterval4");
			}
		}

		public static string DescriptionAttributeStripLine_Interval
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeStripLine_Interval");
			}
		}

		public static string DescriptionAttributeInterval6
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeInterval6");
			}
		}

		public static string DescriptionAttributeLabel_Interval
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeLabel_Interval");
			}
		}

		public static string DescriptionAttributeStripLine_TitleLineAlignment
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeStripLine_TitleLineAlignment");
			}
		}

		public static string DescriptionAttributeChart_BorderlineColor
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeChart_BorderlineColor");
			}
		}

		public static string DescriptionAttributeMaximum
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeMaximum");
			}
		}

		public static string DescriptionAttributeLegend_TitleBackColor
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeLegend_TitleBackColor");
			}
		}

		public static string DescriptionAttributeYAxisName
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeYAxisName");
			}
		}

		public static string DescriptionAttributeElementPosition_Auto
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeElementPosition_Auto");
			}
		}

		public static string DescriptionAttributeSeries_YAxisType
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeSeries_YAxisType");
			}
		}

		public static string DescriptionAttributeCoolMenuOrganizer_MenuPopupHandler
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolMenuOrganizer_MenuPopupHandler");
			}
		}

		public static string DescriptionAttributeTextAnnotation_LineStyle
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeTextAnnotation_LineStyle");
			}
		}

		public static string DescriptionAttributeFinancialMarker_LineStyle
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeFinancialMarker_LineStyle");
			}
		}

		public static string DescriptionAttributeLineStyle4
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeLineStyle4");
			}
		}

		public static string DescriptionAttributeCursor_LineStyle
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCursor_LineStyle");
			}
		}

		public static string DescriptionAttributeLineStyle6
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeLineStyle6");
			}
		}

		public static string DescriptionAttributeLineStyle7
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeLineStyle7");
			}
		}

		public static string DescriptionAttributeAxisScaleBreakStyle_LineStyle
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeAxisScaleBreakStyle_LineStyle");
			}
		}

		public static string DescriptionAttributeLineStyle9
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeLineStyle9");
			}
		}

		public static string DescriptionAttributeLogarithmBase
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeLogarithmBase");
			}
		}

		public static string DescriptionAttributeCoolMenuItem_ImageID
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolMenuItem_ImageID");
			}
		}

		public static string DescriptionAttributeCoolBarButtonControl_ImageID
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolBarButtonControl_ImageID");
			}
		}

		public static string DescriptionAttributeCommand_ImageID
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCommand_ImageID");
			}
		}

		public static string DescriptionAttributeAntiAlias
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeAntiAlias");
			}
		}

		public static string DescriptionAttributeAxisPosition
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeAxisPosition");
			}
		}

		public static string DescriptionAttributeCoolBarCollection_OnSetComplete
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolBarCollection_OnSetComplete");
			}
		}

		public static string DescriptionAttributeCoolBarSlotCollection_OnSetComplete
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolBarSlotCollection_OnSetComplete");
			}
		}

		public static string DescriptionAttributeCoolBarItemCollection_OnSetComplete
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolBarItemCollection_OnSetComplete");
			}
		}

		public static string DescriptionAttributeStripLine_BackImageMode
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeStripLine_BackImageMode");
			}
		}

		public static string DescriptionAttributeBackImageMode3
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeBackImageMode3");
			}
		}

		public static string DescriptionAttributeBackImageMode4
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeBackImageMode4");
			}
		}

		public static string DescriptionAttributeLegend_BackImageMode
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeLegend_BackImageMode");
			}
		}

		public static string DescriptionAttributeTitle_BackImageMode
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeTitle_BackImageMode");
			}
		}

		public static string DescriptionAttributeChartArea_BackImageMode
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeChartArea_BackImageMode");
			}
		}

		public static string DescriptionAttributeCoolMenuOrganizer_DisplayingImage
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolMenuOrganizer_DisplayingImage");
			}
		}

		public static string DescriptionAttributeChartSerializer_IgnoreUnknownXmlAttributes
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeChartSerializer_IgnoreUnknownXmlAttributes");
			}
		}

		public static string DescriptionAttributeAxisScaleSegment_Tag
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeAxisScaleSegment_Tag");
			}
		}

		public static string DescriptionAttributeLegendItem_Tag
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeLegendItem_Tag");
			}
		}

		public static string DescriptionAttributeCustomLabel_Tag
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCustomLabel_Tag");
			}
		}

		public static string DescriptionAttributeTag5
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeTag5");
			}
		}

		public static string DescriptionAttributeDundasNumericEditor_Tag
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeDundasNumericEditor_Tag");
			}
		}

		public static string DescriptionAttributeCoolBar_MinimumHeight
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolBar_MinimumHeight");
			}
		}

		public static string DescriptionAttributeAngleTrackFormEvent_ValueChanged
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeAngleTrackFormEvent_ValueChanged");
			}
		}

		public static string DescriptionAttributeImageAnnotation_ImageMode
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeImageAnnotation_ImageMode");
			}
		}

		public static string DescriptionAttributeLegend
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeLegend");
			}
		}

		public static string DescriptionAttributeLegend_Legend
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeLegend_Legend");
			}
		}

		public static string DescriptionAttributeSeries_Legend
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeSeries_Legend");
			}
		}

		public static string DescriptionAttributeCommand_Shortcut
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCommand_Shortcut");
			}
		}

		public static string DescriptionAttributeDataPointComparer_DataPointComparer
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeDataPointComparer_DataPointComparer");
			}
		}

		public static string DescriptionAttributeBackHatchStyle
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeBackHatchStyle");
			}
		}

		public static string DescriptionAttributeCalloutAnnotation_BackHatchStyle
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCalloutAnnotation_BackHatchStyle");
			}
		}

		public static string DescriptionAttributeBackHatchStyle4
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeBackHatchStyle4");
			}
		}

		public static string DescriptionAttributeBackHatchStyle5
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeBackHatchStyle5");
			}
		}

		public static string DescriptionAttributeLegendItem_BackHatchStyle
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeLegendItem_BackHatchStyle");
			}
		}

		public static string DescriptionAttributeTitle_BackHatchStyle
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeTitle_BackHatchStyle");
			}
		}

		public static string DescriptionAttributeLegend_BackHatchStyle
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeLegend_BackHatchStyle");
			}
		}

		public static string DescriptionAttributeBackHatchStyle9
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeBackHatchStyle9");
			}
		}

		public static string DescriptionAttributeImageAnnotation_BackHatchStyle
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeImageAnnotation_BackHatchStyle");
			}
		}

		public static string DescriptionAttributeCoolBarButtonControl_ButtonStyle
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolBarButtonControl_ButtonStyle");
			}
		}

		public static string DescriptionAttributeCoolBarAdornments_CoolBarAdornments
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolBarAdornments_CoolBarAdornments");
			}
		}

		public static string DescriptionAttributeCoolBarDictionary_Item
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolBarDictionary_Item");
			}
		}

		public static string DescriptionAttributeChartAreaCollection_Item
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeChartAreaCollection_Item");
			}
		}

		public static string DescriptionAttributeLegendCollection_Item
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeLegendCollection_Item");
			}
		}

		public static string DescriptionAttributeCoolBarItemDictionary_Item
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolBarItemDictionary_Item");
			}
		}

		public static string DescriptionAttributeAnnotationCollection_Item
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeAnnotationCollection_Item");
			}
		}

		public static string DescriptionAttributeSubAxisCollection_Item
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeSubAxisCollection_Item");
			}
		}

		public static string DescriptionAttributeSeriesCollection_Item
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeSeriesCollection_Item");
			}
		}

		public static string DescriptionAttributeCoolBarSlotCollection_Item
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolBarSlotCollection_Item");
			}
		}

		public static string DescriptionAttributeFinancialMarkersCollection_Item
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeFinancialMarkersCollection_Item");
			}
		}

		public static string DescriptionAttributeCoolBarItemCollection_Item
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolBarItemCollection_Item");
			}
		}

		public static string DescriptionAttributeAnnotationPathPointCollection_Item
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeAnnotationPathPointCollection_Item");
			}
		}

		public static string DescriptionAttributeLegendCellColumnCollection_Item
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeLegendCellColumnCollection_Item");
			}
		}

		public static string DescriptionAttributeCoolBarSimpleCollection_Item
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolBarSimpleCollection_Item");
			}
		}

		public static string DescriptionAttributeCoolBarRectangleCollection_Item
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolBarRectangleCollection_Item");
			}
		}

		public static string DescriptionAttributeAxisScaleSegmentCollection_Item
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeAxisScaleSegmentCollection_Item");
			}
		}

		public static string DescriptionAttributeCoolBarDockDictionary_Item
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolBarDockDictionary_Item");
			}
		}

		public static string DescriptionAttributeLegendCellCollection_Item
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeLegendCellCollection_Item");
			}
		}

		public static string DescriptionAttributeCoolMenuItemInfo_Item
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolMenuItemInfo_Item");
			}
		}

		public static string DescriptionAttributeCoolBarCollection_Item
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolBarCollection_Item");
			}
		}

		public static string DescriptionAttributeNamedImagesCollection_Item
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeNamedImagesCollection_Item");
			}
		}

		public static string DescriptionAttributeCommand_CommandId
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCommand_CommandId");
			}
		}

		public static string DescriptionAttributeCoolBarRectangleCollection_CoolBarRectangleCollection
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolBarRectangleCollection_CoolBarRectangleCollection");
			}
		}

		public static string DescriptionAttributeAxisScaleSegment_ScaleMinimum
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeAxisScaleSegment_ScaleMinimum");
			}
		}

		public static string DescriptionAttributeSmartLabels
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeSmartLabels");
			}
		}

		public static string DescriptionAttributeSeries_SmartLabels
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeSeries_SmartLabels");
			}
		}

		public static string DescriptionAttributeSmartLabels_SmartLabels
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeSmartLabels_SmartLabels");
			}
		}

		public static string DescriptionAttributeChart_BorderlineStyle
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeChart_BorderlineStyle");
			}
		}

		public static string DescriptionAttributeChartMirror_EnableContextMenu
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeChartMirror_EnableContextMenu");
			}
		}

		public static string DescriptionAttributeBorderSkinAttributes_FrameBackImageMode
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeBorderSkinAttributes_FrameBackImageMode");
			}
		}

		public static string DescriptionAttributeMinorTickMark
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeMinorTickMark");
			}
		}

		public static string DescriptionAttributeMapAreasCollection_MapAreasCollection
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeMapAreasCollection_MapAreasCollection");
			}
		}

		public static string DescriptionAttributeMovingDirection
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeMovingDirection");
			}
		}

		public static string DescriptionAttributeIResultOutput_IResultOutput
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeIResultOutput_IResultOutput");
			}
		}

		public static string DescriptionAttributeCursor_UserSelection
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCursor_UserSelection");
			}
		}

		public static string DescriptionAttributeCoolBarItemDictionary_CoolBarItemDictionary
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolBarItemDictionary_CoolBarItemDictionary");
			}
		}

		public static string DescriptionAttributeChartArea
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeChartArea");
			}
		}

		public static string DescriptionAttributeSeries_ChartArea
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeSeries_ChartArea");
			}
		}

		public static string DescriptionAttributeChartArea_ChartArea
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeChartArea_ChartArea");
			}
		}

		public static string DescriptionAttributeToolTipEventArgs_HitTestResult
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeToolTipEventArgs_HitTestResult");
			}
		}

		public static string DescriptionAttributeAxisScaleSegment_AxisScaleSegment
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeAxisScaleSegment_AxisScaleSegment");
			}
		}

		public static string DescriptionAttributeCoolBarSlot_CoolBarSlot
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolBarSlot_CoolBarSlot");
			}
		}

		public static string DescriptionAttributeCoolMenuOrganizer_DrawCheckBox
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolMenuOrganizer_DrawCheckBox");
			}
		}

		public static string DescriptionAttributeLabelHref
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeLabelHref");
			}
		}

		public static string DescriptionAttributeCoolBarButton_OnClick
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolBarButton_OnClick");
			}
		}

		public static string DescriptionAttributeCoolBarButtonControl_OnClick
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolBarButtonControl_OnClick");
			}
		}

		public static string DescriptionAttributeLegend_ItemColumnSeparatorColor
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeLegend_ItemColumnSeparatorColor");
			}
		}

		public static string DescriptionAttributeCoolBarSlotCollection_OnInsert
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolBarSlotCollection_OnInsert");
			}
		}

		public static string DescriptionAttributeCoolBarItemCollection_OnInsert
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolBarItemCollection_OnInsert");
			}
		}

		public static string DescriptionAttributeCoolBarCollection_OnInsert
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolBarCollection_OnInsert");
			}
		}

		public static string DescriptionAttributeDataManipulator
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeDataManipulator");
			}
		}

		public static string DescriptionAttributeTitle_Color
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeTitle_Color");
			}
		}

		public static string DescriptionAttributeLegendItem_Color
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeLegendItem_Color");
			}
		}

		public static string DescriptionAttributeColor4
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeColor4");
			}
		}

		public static string DescriptionAttributeMargins_Right
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeMargins_Right");
			}
		}

		public static string DescriptionAttributeRight3
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeRight3");
			}
		}

		public static string DescriptionAttributeChart_OnBackPaint
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeChart_OnBackPaint");
			}
		}

		public static string DescriptionAttributeLineColor
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeLineColor");
			}
		}

		public static string DescriptionAttributeLineColor3
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeLineColor3");
			}
		}

		public static string DescriptionAttributeTextAnnotation_LineColor
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeTextAnnotation_LineColor");
			}
		}

		public static string DescriptionAttributeLineColor5
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeLineColor5");
			}
		}

		public static string DescriptionAttributeCursor_LineColor
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCursor_LineColor");
			}
		}

		public static string DescriptionAttributeAxisScaleBreakStyle_LineColor
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeAxisScaleBreakStyle_LineColor");
			}
		}

		public static string DescriptionAttributeLineColor8
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeLineColor8");
			}
		}

		public static string DescriptionAttributeFinancialMarker_LineColor
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeFinancialMarker_LineColor");
			}
		}

		public static string DescriptionAttributeAxisScrollBar_LineColor
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeAxisScrollBar_LineColor");
			}
		}

		public static string DescriptionAttributeImageAnnotation_LineColor
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeImageAnnotation_LineColor");
			}
		}

		public static string DescriptionAttributeFadingAnimation_StartTextColor
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeFadingAnimation_StartTextColor");
			}
		}

		public static string DescriptionAttributeCoolBar_ImageList
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolBar_ImageList");
			}
		}

		public static string DescriptionAttributeCoolMenuOrganizer_ImageList
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolMenuOrganizer_ImageList");
			}
		}

		public static string DescriptionAttributeArrowAnnotation_ArrowStyle
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeArrowAnnotation_ArrowStyle");
			}
		}

		public static string DescriptionAttributeArrowStyle_ArrowStyle
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeArrowStyle_ArrowStyle");
			}
		}

		public static string DescriptionAttributeCalloutLineColor
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCalloutLineColor");
			}
		}

		public static string DescriptionAttributeSeries_XValueType
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeSeries_XValueType");
			}
		}

		public static string DescriptionAttributeCoolMenuOrganizer_PopupBackgroundColor
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolMenuOrganizer_PopupBackgroundColor");
			}
		}

		public static string DescriptionAttributeCoolMenuItem_OnItemPropertyChanged
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolMenuItem_OnItemPropertyChanged");
			}
		}

		public static string DescriptionAttributeAnnotationGroup_Annotations
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeAnnotationGroup_Annotations");
			}
		}

		public static string DescriptionAttributeAnnotations3
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeAnnotations3");
			}
		}

		public static string DescriptionAttributeCoolMenuOrganizer_DrawBackground
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolMenuOrganizer_DrawBackground");
			}
		}

		public static string DescriptionAttributeMinorGrid
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeMinorGrid");
			}
		}

		public static string DescriptionAttributeCoolMenuItem_ToolTipText
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolMenuItem_ToolTipText");
			}
		}

		public static string DescriptionAttributeToolTipText3
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeToolTipText3");
			}
		}

		public static string DescriptionAttributeDundasNumericEditor_MaxLength
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeDundasNumericEditor_MaxLength");
			}
		}

		public static string DescriptionAttributeCoolBarSlot_Owner
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolBarSlot_Owner");
			}
		}

		public static string DescriptionAttributeCoolBarCollection_Owner
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolBarCollection_Owner");
			}
		}

		public static string DescriptionAttributeCoolBarItemCollection_Owner
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolBarItemCollection_Owner");
			}
		}

		public static string DescriptionAttributeCoolBarTextBoxControl_Owner
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolBarTextBoxControl_Owner");
			}
		}

		public static string DescriptionAttributeCoolBarButtonControl_Owner
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolBarButtonControl_Owner");
			}
		}

		public static string DescriptionAttributeCoolBarSlotCollection_Owner
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolBarSlotCollection_Owner");
			}
		}

		public static string DescriptionAttributeCoolBar_Owner
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolBar_Owner");
			}
		}

		public static string DescriptionAttributeCoolBarComboBoxControl_Owner
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolBarComboBoxControl_Owner");
			}
		}

		public static string DescriptionAttributeCoolBarSeparatorControl_Owner
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolBarSeparatorControl_Owner");
			}
		}

		public static string DescriptionAttributeOwner11
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeOwner11");
			}
		}

		public static string DescriptionAttributeCoolBarGripper_Owner
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolBarGripper_Owner");
			}
		}

		public static string DescriptionAttributeCoolBarGripper_OnMouseUp
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolBarGripper_OnMouseUp");
			}
		}

		public static string DescriptionAttributeCoolBarButtonControl_OnMouseUp
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolBarButtonControl_OnMouseUp");
			}
		}

		public static string DescriptionAttributeCommand_Description
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCommand_Description");
			}
		}

		public static string DescriptionAttributeCoolBarSlotCollection_OnClearComplete
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolBarSlotCollection_OnClearComplete");
			}
		}

		public static string DescriptionAttributeCoolBarCollection_OnClearComplete
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolBarCollection_OnClearComplete");
			}
		}

		public static string DescriptionAttributeCoolBarItemCollection_OnClearComplete
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolBarItemCollection_OnClearComplete");
			}
		}

		public static string DescriptionAttributeMapArea_Custom
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeMapArea_Custom");
			}
		}

		public static string DescriptionAttributeCoolBarSimpleCollection_CoolBarSimpleCollection
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolBarSimpleCollection_CoolBarSimpleCollection");
			}
		}

		public static string DescriptionAttributeChart_EnableViewState
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeChart_EnableViewState");
			}
		}

		public static string DescriptionAttributeChartArea3DStyle_Enable3D
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeChartArea3DStyle_Enable3D");
			}
		}

		public static string DescriptionAttributeInterlacedColor
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeInterlacedColor");
			}
		}

		public static string DescriptionAttributeLegendCellColumn_Margins
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeLegendCellColumn_Margins");
			}
		}

		public static string DescriptionAttributeMargins_Margins
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeMargins_Margins");
			}
		}

		public static string DescriptionAttributeLegendCell_Margins
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeLegendCell_Margins");
			}
		}

		public static string DescriptionAttributeLegendItem_MarkerColor
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeLegendItem_MarkerColor");
			}
		}

		public static string DescriptionAttributeMarkerColor3
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeMarkerColor3");
			}
		}

		public static string DescriptionAttributeSelectionManagerExtended_MarkerColor
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeSelectionManagerExtended_MarkerColor");
			}
		}

		public static string DescriptionAttributeChart_Size
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeChart_Size");
			}
		}

		public static string DescriptionAttributeTickMark_Size
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeTickMark_Size");
			}
		}
	}
}
