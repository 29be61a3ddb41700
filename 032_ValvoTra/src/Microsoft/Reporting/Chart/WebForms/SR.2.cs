/*
 * Exposes read-only static string properties on SR, each fetching one entry by passing a key
 * literal to SR.Keys.GetString and returning that result unchanged. The key literal in every
 * getter is spelled exactly like the property's own name, so the name a caller writes is also the
 * lookup key. No field or shared state is held here and no call order is needed; each read is an
 * independent lookup with no cached copy. Because the members are static, callers read them as
 * SR.PropertyName without creating an instance.
 */
namespace Microsoft.Reporting.Chart.WebForms
{
    /// <summary>
    /// SR, provides access to gloabl resource
    /// </summary>
    internal partial class SR
    {
        /// <summary>
        /// The pattern here applies to every property in the class: the getter hands its own name,
        /// as a string literal, to SR.Keys.GetString and returns whatever comes back. If you rename
        /// a property, rename the literal too if it must still fetch the same entry. The compiler
        /// does not check the text inside the quotes against anything.
        /// </summary>
        public static string DescriptionAttributeLegend_Enabled
        {
            // This lookup runs again on every read, so two reads of this property make two
            // GetString calls. Code that needs the value repeatedly in a loop can read it once
            // into a local.
            get { return SR.Keys.GetString("DescriptionAttributeLegend_Enabled"); }
        }
        /// <summary>
        /// A numeric suffix such as 5 is part of the key text. DescriptionAttributeEnabled5 and
        /// DescriptionAttributeLegend_Enabled ask for different entries, even though both end in
        /// Enabled.
        /// </summary>
        public static string DescriptionAttributeEnabled5
        {
            get { return SR.Keys.GetString("DescriptionAttributeEnabled5"); }
        }
        /// <summary>
        /// Underscores are copied into the key exactly as written. Changing
        /// AxisScaleBreakStyle_Enabled to another spelling in only one of the two places makes the
        /// property ask for a different key.
        /// </summary>
        public static string DescriptionAttributeAxisScaleBreakStyle_Enabled
        {
            get { return SR.Keys.GetString("DescriptionAttributeAxisScaleBreakStyle_Enabled"); }
        }
        public static string DescriptionAttributeEnabled7
        {
            get { return SR.Keys.GetString("DescriptionAttributeEnabled7"); }
        }
        public static string DescriptionAttributeLabel_Enabled
        {
            get { return SR.Keys.GetString("DescriptionAttributeLabel_Enabled"); }
        }
        public static string DescriptionAttributeContextMenuAttributes_Enabled
        {
            get { return SR.Keys.GetString("DescriptionAttributeContextMenuAttributes_Enabled"); }
        }
        public static string DescriptionAttributeCommand_Enabled
        {
            get { return SR.Keys.GetString("DescriptionAttributeCommand_Enabled"); }
        }
        public static string DescriptionAttributeLegendItem_Enabled
        {
            get { return SR.Keys.GetString("DescriptionAttributeLegendItem_Enabled"); }
        }
        public static string DescriptionAttributeAxisScrollBar_Enabled
        {
            get { return SR.Keys.GetString("DescriptionAttributeAxisScrollBar_Enabled"); }
        }
        public static string DescriptionAttributeEnabled13
        {
            get { return SR.Keys.GetString("DescriptionAttributeEnabled13"); }
        }
        public static string DescriptionAttributeSeries_Enabled
        {
            get { return SR.Keys.GetString("DescriptionAttributeSeries_Enabled"); }
        }
        /// <summary>
        /// Each literal matches its property name, and C# allows no two members of one class with
        /// the same name. So no two getters in this class request the same key, and adding a
        /// property with an existing name fails to compile rather than silently sharing an entry.
        /// </summary>
        public static string DescriptionAttributeLegendCell_CellSpan
        {
            get { return SR.Keys.GetString("DescriptionAttributeLegendCell_CellSpan"); }
        }
        public static string DescriptionAttributeCursor_SelectionColor
        {
            get { return SR.Keys.GetString("DescriptionAttributeCursor_SelectionColor"); }
        }
        public static string DescriptionAttributeInterlaced
        {
            get { return SR.Keys.GetString("DescriptionAttributeInterlaced"); }
        }
        public static string DescriptionAttributeCoolBarSeparatorControl_CoolBarSeparatorControl
        {
            get { return SR.Keys.GetString("DescriptionAttributeCoolBarSeparatorControl_CoolBarSeparatorControl"); }
        }
        public static string DescriptionAttributeMapArea_Coordinates
        {
            get { return SR.Keys.GetString("DescriptionAttributeMapArea_Coordinates"); }
        }
        public static string DescriptionAttributeControl
        {
            get { return SR.Keys.GetString("DescriptionAttributeControl"); }
        }
        public static string DescriptionAttributeControl3
        {
            get { return SR.Keys.GetString("DescriptionAttributeControl3"); }
        }
        public static string DescriptionAttributeCoolBarItem_Control
        {
            get { return SR.Keys.GetString("DescriptionAttributeCoolBarItem_Control"); }
        }
        public static string DescriptionAttributeSelectionManagerExtended_EnableSelection
        {
            get { return SR.Keys.GetString("DescriptionAttributeSelectionManagerExtended_EnableSelection"); }
        }
        public static string DescriptionAttributeChartEvent_PostPaint
        {
            get { return SR.Keys.GetString("DescriptionAttributeChartEvent_PostPaint"); }
        }
        /// <summary>
        /// The 2 in ChartEvent2 is part of the key, so this getter and
        /// DescriptionAttributeChartEvent_PostPaint fetch separate entries.
        /// </summary>
        public static string DescriptionAttributeChartEvent2_PostPaint
        {
            get { return SR.Keys.GetString("DescriptionAttributeChartEvent2_PostPaint"); }
        }
        public static string DescriptionAttributeStripLine_Title
        {
            get { return SR.Keys.GetString("DescriptionAttributeStripLine_Title"); }
        }
        public static string DescriptionAttributeChartMirror_Title
        {
            get { return SR.Keys.GetString("DescriptionAttributeChartMirror_Title"); }
        }
        public static string DescriptionAttributeLegend_Title
        {
            get { return SR.Keys.GetString("DescriptionAttributeLegend_Title"); }
        }
        public static string DescriptionAttributeTitle5
        {
            get { return SR.Keys.GetString("DescriptionAttributeTitle5"); }
        }
        public static string DescriptionAttributeTitle6
        {
            get { return SR.Keys.GetString("DescriptionAttributeTitle6"); }
        }
        public static string DescriptionAttributeAnnotation_Annotation
        {
            get { return SR.Keys.GetString("DescriptionAttributeAnnotation_Annotation"); }
        }
        public static string DescriptionAttributeLegend_TitleFont
        {
            get { return SR.Keys.GetString("DescriptionAttributeLegend_TitleFont"); }
        }
        public static string DescriptionAttributeStripLine_TitleFont
        {
            get { return SR.Keys.GetString("DescriptionAttributeStripLine_TitleFont"); }
        }
        public static string DescriptionAttributeTitleFont4
        {
            get { return SR.Keys.GetString("DescriptionAttributeTitleFont4"); }
        }
        public static string DescriptionAttributeTitleFont5
        {
            get { return SR.Keys.GetString("DescriptionAttributeTitleFont5"); }
        }
        public static string DescriptionAttributeChartArea_Axes
        {
            get { return SR.Keys.GetString("DescriptionAttributeChartArea_Axes"); }
        }
        public static string DescriptionAttributeCommandResult_IsSuccess
        {
            get { return SR.Keys.GetString("DescriptionAttributeCommandResult_IsSuccess"); }
        }
        public static string DescriptionAttributeChartSerializer_NonSerializableContent
        {
            get { return SR.Keys.GetString("DescriptionAttributeChartSerializer_NonSerializableContent"); }
        }
        /// <summary>
        /// The ShadowOffset getters differ only in the prefix before the underscore or in a
        /// trailing number. Each one still performs its own lookup, and none of them falls back to
        /// another's key.
        /// </summary>
        public static string DescriptionAttributeLegendItem_ShadowOffset
        {
            get { return SR.Keys.GetString("DescriptionAttributeLegendItem_ShadowOffset"); }
        }
        public static string DescriptionAttributeLegend_ShadowOffset
        {
            get { return SR.Keys.GetString("DescriptionAttributeLegend_ShadowOffset"); }
        }
        public static string DescriptionAttributeChartArea_ShadowOffset
        {
            get { return SR.Keys.GetString("DescriptionAttributeChartArea_ShadowOffset"); }
        }
        public static string DescriptionAttributeSeries_ShadowOffset
        {
            get { return SR.Keys.GetString("DescriptionAttributeSeries_ShadowOffset"); }
        }
        public static string DescriptionAttributeTitle_ShadowOffset
        {
            get { return SR.Keys.GetString("DescriptionAttributeTitle_ShadowOffset"); }
        }
        public static string DescriptionAttributeShadowOffset7
        {
            get { return SR.Keys.GetString("DescriptionAttributeShadowOffset7"); }
        }
        public static string DescriptionAttributeAnnotationGroup_ShadowOffset
        {
            get { return SR.Keys.GetString("DescriptionAttributeAnnotationGroup_ShadowOffset"); }
        }
        public static string DescriptionAttributeToolBarAttributes_ShadowOffset
        {
            get { return SR.Keys.GetString("DescriptionAttributeToolBarAttributes_ShadowOffset"); }
        }
        public static string DescriptionAttributeRepeat
        {
            get { return SR.Keys.GetString("DescriptionAttributeRepeat"); }
        }
        public static string DescriptionAttributeCoolMenuItemInfo_MenuItemMeasureHandler
        {
            get { return SR.Keys.GetString("DescriptionAttributeCoolMenuItemInfo_MenuItemMeasureHandler"); }
        }
        public static string DescriptionAttributeCalloutLineAnchorCap
        {
            get { return SR.Keys.GetString("DescriptionAttributeCalloutLineAnchorCap"); }
        }
        /// <summary>
        /// The MapAreaAttributes getters follow the same one-key-per-property rule. To add a
        /// similar property, copy one getter and change both the name and the literal together.
        /// </summary>
        public static string DescriptionAttributeStripLine_MapAreaAttributes
        {
            get { return SR.Keys.GetString("DescriptionAttributeStripLine_MapAreaAttributes"); }
        }
        public static string DescriptionAttributeMapAreaAttributes3
        {
            get { return SR.Keys.GetString("DescriptionAttributeMapAreaAttributes3"); }
        }
        public static string DescriptionAttributeAxis_MapAreaAttributes
        {
            get { return SR.Keys.GetString("DescriptionAttributeAxis_MapAreaAttributes"); }
        }
        public static string DescriptionAttributeLegendCell_MapAreaAttributes
        {
            get { return SR.Keys.GetString("DescriptionAttributeLegendCell_MapAreaAttributes"); }
        }
        public static string DescriptionAttributeTitle_MapAreaAttributes
        {
            get { return SR.Keys.GetString("DescriptionAttributeTitle_MapAreaAttributes"); }
        }
        public static string DescriptionAttributeLegendCellColumn_MapAreaAttributes
        {
            get { return SR.Keys.GetString("DescriptionAttributeLegendCellColumn_MapAreaAttributes"); }
        }
        public static string DescriptionAttributeMapArea_MapAreaAttributes
        {
            get { return SR.Keys.GetString("DescriptionAttributeMapArea_MapAreaAttributes"); }
        }
        public static string DescriptionAttributeMapAreaAttributes9
        {
            get { return SR.Keys.GetString("DescriptionAttributeMapAreaAttributes9"); }
        }
        public static string DescriptionAttributeCustomLabel_MapAreaAttributes
        {
            get { return SR.Keys.GetString("DescriptionAttributeCustomLabel_MapAreaAttributes"); }
        }
        public static string DescriptionAttributeSubAxis_SubAxis
        {
            get { return SR.Keys.GetString("DescriptionAttributeSubAxis_SubAxis"); }
        }
        public static string DescriptionAttributeCoolMenuItemInfo_Convert
        {
            get { return SR.Keys.GetString("DescriptionAttributeCoolMenuItemInfo_Convert"); }
        }
        public static string DescriptionAttributeMajorGrid
        {
            get { return SR.Keys.GetString("DescriptionAttributeMajorGrid"); }
        }
        public static string DescriptionAttributeItemProperty_ItemProperty
        {
            get { return SR.Keys.GetString("DescriptionAttributeItemProperty_ItemProperty"); }
        }
        public static string DescriptionAttributeCoolBarButtonControl_OnMouseEnter
        {
            get { return SR.Keys.GetString("DescriptionAttributeCoolBarButtonControl_OnMouseEnter"); }
        }
        public static string DescriptionAttributeCoolBarTextBoxControl_CoolBarTextBoxControl
        {
            get { return SR.Keys.GetString("DescriptionAttributeCoolBarTextBoxControl_CoolBarTextBoxControl"); }
        }
        public static string DescriptionAttributeCoolMenuOrganizer_CoolMenuOrganizer
        {
            get { return SR.Keys.GetString("DescriptionAttributeCoolMenuOrganizer_CoolMenuOrganizer"); }
        }
        public static string DescriptionAttributeElementPosition_Y
        {
            get { return SR.Keys.GetString("DescriptionAttributeElementPosition_Y"); }
        }
        public static string DescriptionAttributeY3
        {
            get { return SR.Keys.GetString("DescriptionAttributeY3"); }
        }
        public static string DescriptionAttributeAnnotationPathPoint_Y
        {
            get { return SR.Keys.GetString("DescriptionAttributeAnnotationPathPoint_Y"); }
        }
        public static string DescriptionAttributeToolTipEventArgs_Y
        {
            get { return SR.Keys.GetString("DescriptionAttributeToolTipEventArgs_Y"); }
        }
        public static string DescriptionAttributePoint3D_Y
        {
            get { return SR.Keys.GetString("DescriptionAttributePoint3D_Y"); }
        }
        public static string DescriptionAttributePoint3D_Z
        {
            get { return SR.Keys.GetString("DescriptionAttributePoint3D_Z"); }
        }
        public static string DescriptionAttributeAnimationCollection_AnimationCollection
        {
            get { return SR.Keys.GetString("DescriptionAttributeAnimationCollection_AnimationCollection"); }
        }
        public static string DescriptionAttributeMajorTickMark
        {
            get { return SR.Keys.GetString("DescriptionAttributeMajorTickMark"); }
        }
        public static string DescriptionAttributeDrawInfinitive
        {
            get { return SR.Keys.GetString("DescriptionAttributeDrawInfinitive"); }
        }
        public static string DescriptionAttributeAxisDataView_MinSize
        {
            get { return SR.Keys.GetString("DescriptionAttributeAxisDataView_MinSize"); }
        }
        public static string DescriptionAttributeLegendCellColumnCollection_LegendCellColumnCollection
        {
            get { return SR.Keys.GetString("DescriptionAttributeLegendCellColumnCollection_LegendCellColumnCollection"); }
        }
        public static string DescriptionAttributeCoolBarItemCollection_CoolBarItemCollection
        {
            get { return SR.Keys.GetString("DescriptionAttributeCoolBarItemCollection_CoolBarItemCollection"); }
        }
        public static string DescriptionAttributeCoolBarButtonStyle_CoolBarButtonStyle
        {
            get { return SR.Keys.GetString("DescriptionAttributeCoolBarButtonStyle_CoolBarButtonStyle"); }
        }
        public static string DescriptionAttributeMarkerOverlapping
        {
            get { return SR.Keys.GetString("DescriptionAttributeMarkerOverlapping"); }
        }
        public static string DescriptionAttributeChart_OnCustomizeLegend
        {
            get { return SR.Keys.GetString("DescriptionAttributeChart_OnCustomizeLegend"); }
        }
        public static string DescriptionAttributeLegendCellColumn_HeaderTextAlignment
        {
            get { return SR.Keys.GetString("DescriptionAttributeLegendCellColumn_HeaderTextAlignment"); }
        }
        public static string DescriptionAttributeCommand_CommandType
        {
            get { return SR.Keys.GetString("DescriptionAttributeCommand_CommandType"); }
        }
        public static string DescriptionAttributeCoolMenuOrganizer_DetachMenu
        {
            get { return SR.Keys.GetString("DescriptionAttributeCoolMenuOrganizer_DetachMenu"); }
        }
        public static string DescriptionAttributeScrollBarEventArgs_MousePositionY
        {
            get { return SR.Keys.GetString("DescriptionAttributeScrollBarEventArgs_MousePositionY"); }
        }
        public static string DescriptionAttributeOrganizerPropertyChangedEventArgs_OrganizerPropertyChangedEventArgs
        {
            get { return SR.Keys.GetString("DescriptionAttributeOrganizerPropertyChangedEventArgs_OrganizerPropertyChangedEventArgs"); }
        }
        public static string DescriptionAttributeNamedImage_NamedImage
        {
            get { return SR.Keys.GetString("DescriptionAttributeNamedImage_NamedImage"); }
        }
        public static string DescriptionAttributeCoolMenuOrganizer_SelectedTextColor
        {
            get { return SR.Keys.GetString("DescriptionAttributeCoolMenuOrganizer_SelectedTextColor"); }
        }
        public static string DescriptionAttributeScrollBar
        {
            get { return SR.Keys.GetString("DescriptionAttributeScrollBar"); }
        }
        public static string DescriptionAttributeMapArea_MapArea
        {
            get { return SR.Keys.GetString("DescriptionAttributeMapArea_MapArea"); }
        }
        public static string DescriptionAttributeLegend_CustomItems
        {
            get { return SR.Keys.GetString("DescriptionAttributeLegend_CustomItems"); }
        }
        public static string DescriptionAttributeAnnotationSmartLabelsStyle_AnnotationSmartLabelsStyle
        {
            get { return SR.Keys.GetString("DescriptionAttributeAnnotationSmartLabelsStyle_AnnotationSmartLabelsStyle"); }
        }
        public static string DescriptionAttributePolylineAnnotation_PolylineAnnotation
        {
            get { return SR.Keys.GetString("DescriptionAttributePolylineAnnotation_PolylineAnnotation"); }
        }
        public static string DescriptionAttributeChartEvent_AxisViewChanged
        {
            get { return SR.Keys.GetString("DescriptionAttributeChartEvent_AxisViewChanged"); }
        }
        public static string DescriptionAttributeChartEvent2_AxisViewChanged
        {
            get { return SR.Keys.GetString("DescriptionAttributeChartEvent2_AxisViewChanged"); }
        }
        /// <summary>
        /// Despite names ending in IndexOf or OnInsertComplete, these getters search no collection
        /// and raise no event. Like every member here, they only return a string fetched by key.
        /// </summary>
        public static string DescriptionAttributeCoolBarCollection_IndexOf
        {
            get { return SR.Keys.GetString("DescriptionAttributeCoolBarCollection_IndexOf"); }
        }
        public static string DescriptionAttributeCoolBarRectangleCollection_IndexOf
        {
            get { return SR.Keys.GetString("DescriptionAttributeCoolBarRectangleCollection_IndexOf"); }
        }
        public static string DescriptionAttributeCoolBarItemCollection_IndexOf
        {
            get { return SR.Keys.GetString("DescriptionAttributeCoolBarItemCollection_IndexOf"); }
        }
        public static string DescriptionAttributeCoolBarSimpleCollection_IndexOf
        {
            get { return SR.Keys.GetString("DescriptionAttributeCoolBarSimpleCollection_IndexOf"); }
        }
        public static string DescriptionAttributeCoolBarSlotCollection_IndexOf
        {
            get { return SR.Keys.GetString("DescriptionAttributeCoolBarSlotCollection_IndexOf"); }
        }
        public static string DescriptionAttributeAnimationElement_Object
        {
            get { return SR.Keys.GetString("DescriptionAttributeAnimationElement_Object"); }
        }
        public static string DescriptionAttributeCrossing
        {
            get { return SR.Keys.GetString("DescriptionAttributeCrossing"); }
        }
        public static string DescriptionAttributeMargins_Top
        {
            get { return SR.Keys.GetString("DescriptionAttributeMargins_Top"); }
        }
        public static string DescriptionAttributeCoolMenuItemInfo_CalculateRectangles
        {
            get { return SR.Keys.GetString("DescriptionAttributeCoolMenuItemInfo_CalculateRectangles"); }
        }
        public static string DescriptionAttributeLegendCellColumn_HeaderFont
        {
            get { return SR.Keys.GetString("DescriptionAttributeLegendCellColumn_HeaderFont"); }
        }
        public static string DescriptionAttributeDundasNumericEditor_Columns
        {
            get { return SR.Keys.GetString("DescriptionAttributeDundasNumericEditor_Columns"); }
        }
        public static string DescriptionAttributeCoolMenuItemInfo_ImageIndex
        {
            get { return SR.Keys.GetString("DescriptionAttributeCoolMenuItemInfo_ImageIndex"); }
        }
        public static string DescriptionAttributeLegend_InterlacedRows
        {
            get { return SR.Keys.GetString("DescriptionAttributeLegend_InterlacedRows"); }
        }
        public static string DescriptionAttributeCoolBarButtonControl_Button
        {
            get { return SR.Keys.GetString("DescriptionAttributeCoolBarButtonControl_Button"); }
        }
        public static string DescriptionAttributeCoolMenuOrganizer_DrawAccelerator
        {
            get { return SR.Keys.GetString("DescriptionAttributeCoolMenuOrganizer_DrawAccelerator"); }
        }
        public static string DescriptionAttributeCoolBarButtonControl_ShowText
        {
            get { return SR.Keys.GetString("DescriptionAttributeCoolBarButtonControl_ShowText"); }
        }
        public static string DescriptionAttributeCoolMenuItem_ShowText
        {
            get { return SR.Keys.GetString("DescriptionAttributeCoolMenuItem_ShowText"); }
        }
        public static string DescriptionAttributeAxisDataView_MinSizeType
        {
            get { return SR.Keys.GetString("DescriptionAttributeAxisDataView_MinSizeType"); }
        }
        public static string DescriptionAttributeCoolMenuItemInfo_MenuItemPropertyChanged
        {
            get { return SR.Keys.GetString("DescriptionAttributeCoolMenuItemInfo_MenuItemPropertyChanged"); }
        }
        public static string DescriptionAttributeCoolBarCollection_OnInsertComplete
        {
            get { return SR.Keys.GetString("DescriptionAttributeCoolBarCollection_OnInsertComplete"); }
        }
        public static string DescriptionAttributeCoolBarSlotCollection_OnInsertComplete
        {
            get { return SR.Keys.GetString("DescriptionAttributeCoolBarSlotCollection_OnInsertComplete"); }
        }
        public static string DescriptionAttributeCoolBarItemCollection_OnInsertComplete
        {
            get { return SR.Keys.GetString("DescriptionAttributeCoolBarItemCollection_OnInsertComplete"); }
        }
        /// <summary>
        /// DescriptionAttributeLineWidth, the one with no prefix and no suffix, is its own key. It
        /// is distinct from DescriptionAttributeLineWidth7, 8 and 9 and from the prefixed LineWidth
        /// getters that follow.
        /// </summary>
        public static string DescriptionAttributeLineWidth
        {
            get { return SR.Keys.GetString("DescriptionAttributeLineWidth"); }
        }
        public static string DescriptionAttributeFinancialMarker_LineWidth
        {
            get { return SR.Keys.GetString("DescriptionAttributeFinancialMarker_LineWidth"); }
        }
        public static string DescriptionAttributeTextAnnotation_LineWidth
        {
            get { return SR.Keys.GetString("DescriptionAttributeTextAnnotation_LineWidth"); }
        }
        public static string DescriptionAttributeCalloutAnnotation_LineWidth
        {
            get { return SR.Keys.GetString("DescriptionAttributeCalloutAnnotation_LineWidth"); }
        }
        public static string DescriptionAttributeCursor_LineWidth
        {
            get { return SR.Keys.GetString("DescriptionAttributeCursor_LineWidth"); }
        }
        public static string DescriptionAttributeLineWidth7
        {
            get { return SR.Keys.GetString("DescriptionAttributeLineWidth7"); }
        }
        public static string DescriptionAttributeLineWidth8
        {
            get { return SR.Keys.GetString("DescriptionAttributeLineWidth8"); }
        }
        public static string DescriptionAttributeLineWidth9
        {
            get { return SR.Keys.GetString("DescriptionAttributeLineWidth9"); }
        }
        public static string DescriptionAttributeAxisScaleBreakStyle_LineWidth
        {
            get { return SR.Keys.GetString("DescriptionAttributeAxisScaleBreakStyle_LineWidth"); }
        }
        public static string DescriptionAttributeImageAnnotation_LineWidth
        {
            get { return SR.Keys.GetString("DescriptionAttributeImageAnnotation_LineWidth"); }
        }
        public static string DescriptionAttributeDataPoint_XValue
        {
            get { return SR.Keys.GetString("DescriptionAttributeDataPoint_XValue"); }
        }
        public static string DescriptionAttributeToolBarAttributes_AllowMouseMoving
        {
            get { return SR.Keys.GetString("DescriptionAttributeToolBarAttributes_AllowMouseMoving"); }
        }
        public static string DescriptionAttributeItemPropertyChangedEventHandler_ItemPropertyChangedEventHandler
        {
            get { return SR.Keys.GetString("DescriptionAttributeItemPropertyChangedEventHandler_ItemPropertyChangedEventHandler"); }
        }
        public static string DescriptionAttributeFadingAnimation_StartShadowColor
        {
            get { return SR.Keys.GetString("DescriptionAttributeFadingAnimation_StartShadowColor"); }
        }
        public static string DescriptionAttributeChartArea_AxisY2
        {
            get { return SR.Keys.GetString("DescriptionAttributeChartArea_AxisY2"); }
        }
        public static string DescriptionAttributeChartArea_AxisX2
        {
            get { return SR.Keys.GetString("DescriptionAttributeChartArea_AxisX2"); }
        }
        public static string DescriptionAttributeChartEvent_AnnotationPositionChanging
        {
            get { return SR.Keys.GetString("DescriptionAttributeChartEvent_AnnotationPositionChanging"); }
        }
        public static string DescriptionAttributeStripLine_StripLine
        {
            get { return SR.Keys.GetString("DescriptionAttributeStripLine_StripLine"); }
        }
        public static string DescriptionAttributeStripLine_TitleAngle
        {
            get { return SR.Keys.GetString("DescriptionAttributeStripLine_TitleAngle"); }
        }
        public static string DescriptionAttributeBorderColor
        {
            get { return SR.Keys.GetString("DescriptionAttributeBorderColor"); }
        }
        public static string DescriptionAttributeChartArea_BorderColor
        {
            get { return SR.Keys.GetString("DescriptionAttributeChartArea_BorderColor"); }
        }
        public static string DescriptionAttributeStripLine_BorderColor
        {
            get { return SR.Keys.GetString("DescriptionAttributeStripLine_BorderColor"); }
        }
        public static string DescriptionAttributeToolBarAttributes_BorderColor
        {
            get { return SR.Keys.GetString("DescriptionAttributeToolBarAttributes_BorderColor"); }
        }
        public static string DescriptionAttributeTitle_BorderColor
        {
            get { return SR.Keys.GetString("DescriptionAttributeTitle_BorderColor"); }
        }
        public static string DescriptionAttributeLegend_BorderColor
        {
            get { return SR.Keys.GetString("DescriptionAttributeLegend_BorderColor"); }
        }
        public static string DescriptionAttributeLegendItem_BorderColor
        {
            get { return SR.Keys.GetString("DescriptionAttributeLegendItem_BorderColor"); }
        }
        public static string DescriptionAttributeBorderColor9
        {
            get { return SR.Keys.GetString("DescriptionAttributeBorderColor9"); }
        }
        public static string DescriptionAttributeCoolMenuItemInfo_MenuItemDrawHandler
        {
            get { return SR.Keys.GetString("DescriptionAttributeCoolMenuItemInfo_MenuItemDrawHandler"); }
        }
        public static string DescriptionAttributeLegendText
        {
            get { return SR.Keys.GetString("DescriptionAttributeLegendText"); }
        }
        public static string DescriptionAttributeCustomLabel_LabelMark
        {
            get { return SR.Keys.GetString("DescriptionAttributeCustomLabel_LabelMark"); }
        }
        public static string DescriptionAttributeTextAntiAliasingQuality
        {
            get { return SR.Keys.GetString("DescriptionAttributeTextAntiAliasingQuality"); }
        }
        public static string DescriptionAttributeAllowMoving
        {
            get { return SR.Keys.GetString("DescriptionAttributeAllowMoving"); }
        }
        public static string DescriptionAttributeCalloutAnnotation_CalloutAnnotation
        {
            get { return SR.Keys.GetString("DescriptionAttributeCalloutAnnotation_CalloutAnnotation"); }
        }
        /// <summary>
        /// The Name group runs from here through DescriptionAttributeChartArea_Name. Its suffixed
        /// members, DescriptionAttributeName4 and DescriptionAttributeName16, sit among the
        /// prefixed ones, and each passes its own distinct literal.
        /// </summary>
        public static string DescriptionAttributeStripLine_Name
        {
            get { return SR.Keys.GetString("DescriptionAttributeStripLine_Name"); }
        }
        public static string DescriptionAttributeTitle_Name
        {
            get { return SR.Keys.GetString("DescriptionAttributeTitle_Name"); }
        }
        public static string DescriptionAttributeName4
        {
            get { return SR.Keys.GetString("DescriptionAttributeName4"); }
        }
        public static string DescriptionAttributeAnnotationPathPoint_Name
        {
            get { return SR.Keys.GetString("DescriptionAttributeAnnotationPathPoint_Name"); }
        }
        public static string DescriptionAttributeLegendCell_Name
        {
            get { return SR.Keys.GetString("DescriptionAttributeLegendCell_Name"); }
        }
        public static string DescriptionAttributeMapArea_Name
        {
            get { return SR.Keys.GetString("DescriptionAttributeMapArea_Name"); }
        }
        public static string DescriptionAttributeFinancialMarker_Name
        {
            get { return SR.Keys.GetString("DescriptionAttributeFinancialMarker_Name"); }
        }
        public static string DescriptionAttributeSeries_Name
        {
            get { return SR.Keys.GetString("DescriptionAttributeSeries_Name"); }
        }
        public static string DescriptionAttributeAxis_Name
        {
            get { return SR.Keys.GetString("DescriptionAttributeAxis_Name"); }
        }
        public static string DescriptionAttributeNamedImage_Name
        {
            get { return SR.Keys.GetString("DescriptionAttributeNamedImage_Name"); }
        }
        public static string DescriptionAttributeSubAxis_Name
        {
            get { return SR.Keys.GetString("DescriptionAttributeSubAxis_Name"); }
        }
        public static string DescriptionAttributeDataPoint_Name
        {
            get { return SR.Keys.GetString("DescriptionAttributeDataPoint_Name"); }
        }
        public static string DescriptionAttributeLegendCellColumn_Name
        {
            get { return SR.Keys.GetString("DescriptionAttributeLegendCellColumn_Name"); }
        }
        public static string DescriptionAttributeLegendItem_Name
        {
            get { return SR.Keys.GetString("DescriptionAttributeLegendItem_Name"); }
        }
        public static string DescriptionAttributeName16
        {
            get { return SR.Keys.GetString("DescriptionAttributeName16"); }
        }
        public static string DescriptionAttributeCommand_Name
        {
            get { return SR.Keys.GetString("DescriptionAttributeCommand_Name"); }
        }
        public static string DescriptionAttributeLegend_Name
        {
            get { return SR.Keys.GetString("DescriptionAttributeLegend_Name"); }
        }
        public static string DescriptionAttributeCustomLabel_Name
        {
            get { return SR.Keys.GetString("DescriptionAttributeCustomLabel_Name"); }
        }
        public static string DescriptionAttributeChartArea_Name
        {
            get { return SR.Keys.GetString("DescriptionAttributeChartArea_Name"); }
        }
        public static string DescriptionAttributeCursor_Cursor
        {
            get { return SR.Keys.GetString("DescriptionAttributeCursor_Cursor"); }
        }
        public static string DescriptionAttributeCoolBarButton_RaiseDropDownEvent
        {
            get { return SR.Keys.GetString("DescriptionAttributeCoolBarButton_RaiseDropDownEvent"); }
        }
        public static string DescriptionAttributeCoolBarButtonControl_Pushed
        {
            get { return SR.Keys.GetString("DescriptionAttributeCoolBarButtonControl_Pushed"); }
        }
        public static string DescriptionAttributeChart_AnimationStartTime
        {
            get { return SR.Keys.GetString("DescriptionAttributeChart_AnimationStartTime"); }
        }
        public static string DescriptionAttributeBorderSkinAttributes_FrameBackGradientType
        {
            get { return SR.Keys.GetString("DescriptionAttributeBorderSkinAttributes_FrameBackGradientType"); }
        }
        public static string DescriptionAttributeAnchorX
        {
            get { return SR.Keys.GetString("DescriptionAttributeAnchorX"); }
        }
        /// <summary>
        /// The ToolTip getters mix an unprefixed key, numbered keys (4, 7) and prefixed keys. The
        /// exact spelling of each literal decides which entry is returned.
        /// </summary>
        public static string DescriptionAttributeToolTip
        {
            get { return SR.Keys.GetString("DescriptionAttributeToolTip"); }
        }
        public static string DescriptionAttributeLegendCellColumn_ToolTip
        {
            get { return SR.Keys.GetString("DescriptionAttributeLegendCellColumn_ToolTip"); }
        }
        public static string DescriptionAttributeToolTip4
        {
            get { return SR.Keys.GetString("DescriptionAttributeToolTip4"); }
        }
        public static string DescriptionAttributeLegendCell_ToolTip
        {
            get { return SR.Keys.GetString("DescriptionAttributeLegendCell_ToolTip"); }
        }
        public static string DescriptionAttributeCustomLabel_ToolTip
        {
            get { return SR.Keys.GetString("DescriptionAttributeCustomLabel_ToolTip"); }
        }
        public static string DescriptionAttributeToolTip7
        {
            get { return SR.Keys.GetString("DescriptionAttributeToolTip7"); }
        }
        public static string DescriptionAttributeMapArea_ToolTip
        {
            get { return SR.Keys.GetString("DescriptionAttributeMapArea_ToolTip"); }
        }
        public static string DescriptionAttributeStripLine_ToolTip
        {
            get { return SR.Keys.GetString("DescriptionAttributeStripLine_ToolTip"); }
        }
        public static string DescriptionAttributeTitle_ToolTip
        {
            get { return SR.Keys.GetString("DescriptionAttributeTitle_ToolTip"); }
        }
        public static string DescriptionAttributeLegend_TableStyle
        {
            get { return SR.Keys.GetString("DescriptionAttributeLegend_TableStyle"); }
        }
        /// <summary>
        /// Like the rest, this getter returns GetString's result directly, with no null check,
        /// trimming or formatting applied in this class. Whatever value the lookup yields reaches
        /// the caller as is.
        /// </summary>
        public static string DescriptionAttributeDataPoint_Empty
        {
            get { return SR.Keys.GetString("DescriptionAttributeDataPoint_Empty"); }
        }
    }
}
