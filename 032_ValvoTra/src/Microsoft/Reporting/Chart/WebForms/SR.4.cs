/*
 * Exposes a flat set of read-only static string properties on SR, each of which passes one string
 * literal to Keys.GetString and returns whatever that call produces. Each literal repeats the name
 * of its own property, so callers refer to a text by a compile-checked member name instead of a
 * raw string. No fields, caching or shared state are declared here, so every read of a property
 * makes a new call. The getters do not depend on one another, so there is no required order of
 * access.
 */
namespace Microsoft.Reporting.Chart.WebForms
{
    internal partial class SR
    {
        /// <summary>
        /// Each key literal matches its property name exactly. If a property is renamed, the
        /// literal must be renamed with it. Otherwise the getter still compiles but looks up a key
        /// that no longer matches its name, and the compiler cannot detect the mismatch inside the
        /// quotes.
        /// </summary>
        public static string DescriptionAttributeCoolMenuItemInfo_TextRectangle { get { return Keys.GetString("DescriptionAttributeCoolMenuItemInfo_TextRectangle"); } }

        public static string DescriptionAttributeCustomLabel_Row { get { return Keys.GetString("DescriptionAttributeCustomLabel_Row"); } }

        public static string DescriptionAttributeLegend_TitleSeparatorColor { get { return Keys.GetString("DescriptionAttributeLegend_TitleSeparatorColor"); } }

        public static string DescriptionAttributeToolBarAttributes_BackColor { get { return Keys.GetString("DescriptionAttributeToolBarAttributes_BackColor"); } }

        /// <summary>
        /// Keys that differ only by a numeric suffix, such as BackColor3, BackColor5, BackColor8
        /// and BackColor9, are separate literals and so separate lookups. Nothing in this code
        /// links them or falls back from one to another.
        /// </summary>
        public static string DescriptionAttributeBackColor3 { get { return Keys.GetString("DescriptionAttributeBackColor3"); } }

        public static string DescriptionAttributeLegendCellColumn_BackColor { get { return Keys.GetString("DescriptionAttributeLegendCellColumn_BackColor"); } }

        public static string DescriptionAttributeBackColor5 { get { return Keys.GetString("DescriptionAttributeBackColor5"); } }

        public static string DescriptionAttributeLegendCell_BackColor { get { return Keys.GetString("DescriptionAttributeLegendCell_BackColor"); } }

        public static string DescriptionAttributeAxisScrollBar_BackColor { get { return Keys.GetString("DescriptionAttributeAxisScrollBar_BackColor"); } }

        public static string DescriptionAttributeBackColor8 { get { return Keys.GetString("DescriptionAttributeBackColor8"); } }

        public static string DescriptionAttributeBackColor9 { get { return Keys.GetString("DescriptionAttributeBackColor9"); } }

        public static string DescriptionAttributeTitle_BackColor { get { return Keys.GetString("DescriptionAttributeTitle_BackColor"); } }

        public static string DescriptionAttributeChartArea_BackColor { get { return Keys.GetString("DescriptionAttributeChartArea_BackColor"); } }

        public static string DescriptionAttributeStripLine_BackColor { get { return Keys.GetString("DescriptionAttributeStripLine_BackColor"); } }

        public static string DescriptionAttributeLegend_BackColor { get { return Keys.GetString("DescriptionAttributeLegend_BackColor"); } }

        public static string DescriptionAttributeImageAnnotation_BackColor { get { return Keys.GetString("DescriptionAttributeImageAnnotation_BackColor"); } }

        /// <summary>
        /// The getter body has no branching, so it adds no handling of its own for a key that
        /// Keys.GetString cannot resolve. Whatever that call returns or throws reaches the caller
        /// unchanged.
        /// </summary>
        public static string DescriptionAttributeChartSerializer_TemplateMode { get { return Keys.GetString("DescriptionAttributeChartSerializer_TemplateMode"); } }

        public static string DescriptionAttributeChartEvent_SaveState { get { return Keys.GetString("DescriptionAttributeChartEvent_SaveState"); } }

        public static string DescriptionAttributeSeries_ShadowColor { get { return Keys.GetString("DescriptionAttributeSeries_ShadowColor"); } }

        public static string DescriptionAttributeTitle_ShadowColor { get { return Keys.GetString("DescriptionAttributeTitle_ShadowColor"); } }

        public static string DescriptionAttributeShadowColor4 { get { return Keys.GetString("DescriptionAttributeShadowColor4"); } }

        public static string DescriptionAttributeLegend_ShadowColor { get { return Keys.GetString("DescriptionAttributeLegend_ShadowColor"); } }

        public static string DescriptionAttributeAnnotationGroup_ShadowColor { get { return Keys.GetString("DescriptionAttributeAnnotationGroup_ShadowColor"); } }

        public static string DescriptionAttributeLegendItem_ShadowColor { get { return Keys.GetString("DescriptionAttributeLegendItem_ShadowColor"); } }

        public static string DescriptionAttributeChartArea_ShadowColor { get { return Keys.GetString("DescriptionAttributeChartArea_ShadowColor"); } }

        public static string DescriptionAttributeToolBarAttributes_ShadowColor { get { return Keys.GetString("DescriptionAttributeToolBarAttributes_ShadowColor"); } }

        public static string DescriptionAttributeAxisScaleBreakStyle_MaxNumberOfBreaks { get { return Keys.GetString("DescriptionAttributeAxisScaleBreakStyle_MaxNumberOfBreaks"); } }

        public static string DescriptionAttributeZoomResetEventArgs_NumberOfViews { get { return Keys.GetString("DescriptionAttributeZoomResetEventArgs_NumberOfViews"); } }

        public static string DescriptionAttributeCommandUIItem_Parameters { get { return Keys.GetString("DescriptionAttributeCommandUIItem_Parameters"); } }

        public static string DescriptionAttributeCommand_Parameters { get { return Keys.GetString("DescriptionAttributeCommand_Parameters"); } }

        /// <summary>
        /// Parameters4 is looked up under its own literal and is independent of the
        /// Command_Parameters and CommandUIItem_Parameters keys next to it. Reading one never reads
        /// the others.
        /// </summary>
        public static string DescriptionAttributeParameters4 { get { return Keys.GetString("DescriptionAttributeParameters4"); } }

        public static string DescriptionAttributeChartEvent_AxisScrollBarClicked { get { return Keys.GetString("DescriptionAttributeChartEvent_AxisScrollBarClicked"); } }

        public static string DescriptionAttributeAnchorY { get { return Keys.GetString("DescriptionAttributeAnchorY"); } }

        public static string DescriptionAttributeLegend_AutoFitMinFontSize { get { return Keys.GetString("DescriptionAttributeLegend_AutoFitMinFontSize"); } }

        public static string DescriptionAttributeChartEvent_AnnotationTextChanged { get { return Keys.GetString("DescriptionAttributeChartEvent_AnnotationTextChanged"); } }

        public static string DescriptionAttributeChart_Series { get { return Keys.GetString("DescriptionAttributeChart_Series"); } }

        public static string DescriptionAttributeSeries_Series { get { return Keys.GetString("DescriptionAttributeSeries_Series"); } }

        public static string DescriptionAttributeToolBarAttributes_Items { get { return Keys.GetString("DescriptionAttributeToolBarAttributes_Items"); } }

        public static string DescriptionAttributeContextMenuAttributes_Items { get { return Keys.GetString("DescriptionAttributeContextMenuAttributes_Items"); } }

        public static string DescriptionAttributeCoolBar_Items { get { return Keys.GetString("DescriptionAttributeCoolBar_Items"); } }

        public static string DescriptionAttributeChart_RepeatAnimation { get { return Keys.GetString("DescriptionAttributeChart_RepeatAnimation"); } }

        public static string DescriptionAttributeResizingMode_ResizingMode { get { return Keys.GetString("DescriptionAttributeResizingMode_ResizingMode"); } }

        public static string DescriptionAttributeMapArea_Shape { get { return Keys.GetString("DescriptionAttributeMapArea_Shape"); } }

        public static string DescriptionAttributeLegend_TextWrapThreshold { get { return Keys.GetString("DescriptionAttributeLegend_TextWrapThreshold"); } }

        public static string DescriptionAttributeChart_CallbackStateContent { get { return Keys.GetString("DescriptionAttributeChart_CallbackStateContent"); } }

        public static string DescriptionAttributeLabelOutsidePlotAreaStyle_LabelOutsidePlotAreaStyle { get { return Keys.GetString("DescriptionAttributeLabelOutsidePlotAreaStyle_LabelOutsidePlotAreaStyle"); } }

        public static string DescriptionAttributeSubAxes { get { return Keys.GetString("DescriptionAttributeSubAxes"); } }

        public static string DescriptionAttributeCoolMenuOrganizer_UserPreferenceChangedHandler { get { return Keys.GetString("DescriptionAttributeCoolMenuOrganizer_UserPreferenceChangedHandler"); } }

        public static string DescriptionAttributeCommandFiringEventArgs_Context { get { return Keys.GetString("DescriptionAttributeCommandFiringEventArgs_Context"); } }

        public static string DescriptionAttributeAxisScaleBreakStyle_StartFromZero { get { return Keys.GetString("DescriptionAttributeAxisScaleBreakStyle_StartFromZero"); } }

        public static string DescriptionAttributeStartFromZero3 { get { return Keys.GetString("DescriptionAttributeStartFromZero3"); } }

        public static string DescriptionAttributeCoolBarDock_CoolBarDock { get { return Keys.GetString("DescriptionAttributeCoolBarDock_CoolBarDock"); } }

        public static string DescriptionAttributeRectangleAnnotation_RectangleAnnotation { get { return Keys.GetString("DescriptionAttributeRectangleAnnotation_RectangleAnnotation"); } }

        /// <summary>
        /// The unprefixed Href key and the prefixed keys that follow, such as MapArea_Href,
        /// Axis_Href and Title_Href, are all distinct literals. A text found under one is not
        /// reused for another here.
        /// </summary>
        public static string DescriptionAttributeHref { get { return Keys.GetString("DescriptionAttributeHref"); } }

        public static string DescriptionAttributeMapArea_Href { get { return Keys.GetString("DescriptionAttributeMapArea_Href"); } }

        public static string DescriptionAttributeAxis_Href { get { return Keys.GetString("DescriptionAttributeAxis_Href"); } }

        public static string DescriptionAttributeLegendCell_Href { get { return Keys.GetString("DescriptionAttributeLegendCell_Href"); } }

        public static string DescriptionAttributeLegendCellColumn_Href { get { return Keys.GetString("DescriptionAttributeLegendCellColumn_Href"); } }

        public static string DescriptionAttributeHref7 { get { return Keys.GetString("DescriptionAttributeHref7"); } }

        public static string DescriptionAttributeCustomLabel_Href { get { return Keys.GetString("DescriptionAttributeCustomLabel_Href"); } }

        public static string DescriptionAttributeStripLine_Href { get { return Keys.GetString("DescriptionAttributeStripLine_Href"); } }

        public static string DescriptionAttributeTitle_Href { get { return Keys.GetString("DescriptionAttributeTitle_Href"); } }

        public static string DescriptionAttributeAxisScaleBreakStyle_BreakLineType { get { return Keys.GetString("DescriptionAttributeAxisScaleBreakStyle_BreakLineType"); } }

        public static string DescriptionAttributeCoolBarSlotCollection_OnRemove { get { return Keys.GetString("DescriptionAttributeCoolBarSlotCollection_OnRemove"); } }

        public static string DescriptionAttributeCoolBarItemCollection_OnRemove { get { return Keys.GetString("DescriptionAttributeCoolBarItemCollection_OnRemove"); } }

        public static string DescriptionAttributeCoolBarCollection_OnRemove { get { return Keys.GetString("DescriptionAttributeCoolBarCollection_OnRemove"); } }

        public static string DescriptionAttributeCoolBarButtonControl_OnMouseLeave { get { return Keys.GetString("DescriptionAttributeCoolBarButtonControl_OnMouseLeave"); } }

        public static string DescriptionAttributeChartEvent_CursorPositionChanged { get { return Keys.GetString("DescriptionAttributeChartEvent_CursorPositionChanged"); } }

        public static string DescriptionAttributeChartSerializer_SerializableContent { get { return Keys.GetString("DescriptionAttributeChartSerializer_SerializableContent"); } }

        public static string DescriptionAttributeCoolMenuOrganizer_SelectedBackgroundColor { get { return Keys.GetString("DescriptionAttributeCoolMenuOrganizer_SelectedBackgroundColor"); } }

        public static string DescriptionAttributeCalloutAnnotation_CalloutStyle { get { return Keys.GetString("DescriptionAttributeCalloutAnnotation_CalloutStyle"); } }

        /// <summary>
        /// CalloutStyle3, CalloutStyle_CalloutStyle and CalloutAnnotation_CalloutStyle are three
        /// separate literals. Editing one key's value affects only the property whose literal
        /// matches it.
        /// </summary>
        public static string DescriptionAttributeCalloutStyle3 { get { return Keys.GetString("DescriptionAttributeCalloutStyle3"); } }

        public static string DescriptionAttributeCalloutStyle_CalloutStyle { get { return Keys.GetString("DescriptionAttributeCalloutStyle_CalloutStyle"); } }

        public static string DescriptionAttributeFinancialMarker_MarkerType { get { return Keys.GetString("DescriptionAttributeFinancialMarker_MarkerType"); } }

        public static string DescriptionAttributeCoolBarSlot_DrawingOrder { get { return Keys.GetString("DescriptionAttributeCoolBarSlot_DrawingOrder"); } }

        public static string DescriptionAttributeCoolMenuOrganizer_DrawImage { get { return Keys.GetString("DescriptionAttributeCoolMenuOrganizer_DrawImage"); } }

        public static string DescriptionAttributeToolBarAttributes_Docking { get { return Keys.GetString("DescriptionAttributeToolBarAttributes_Docking"); } }

        public static string DescriptionAttributeTitle_Docking { get { return Keys.GetString("DescriptionAttributeTitle_Docking"); } }

        public static string DescriptionAttributeLegend_Docking { get { return Keys.GetString("DescriptionAttributeLegend_Docking"); } }

        public static string DescriptionAttributeTripleResolutionImageEvent_ImageChanged { get { return Keys.GetString("DescriptionAttributeTripleResolutionImageEvent_ImageChanged"); } }

        public static string DescriptionAttributeAnnotationGroup_AllowAnchorMoving { get { return Keys.GetString("DescriptionAttributeAnnotationGroup_AllowAnchorMoving"); } }

        public static string DescriptionAttributeAllowAnchorMoving3 { get { return Keys.GetString("DescriptionAttributeAllowAnchorMoving3"); } }

        public static string DescriptionAttributeCommand_Subcommands { get { return Keys.GetString("DescriptionAttributeCommand_Subcommands"); } }

        public static string DescriptionAttributeCoolBar_ShowCustomizeButton { get { return Keys.GetString("DescriptionAttributeCoolBar_ShowCustomizeButton"); } }

        public static string DescriptionAttributeCoolMenuOrganizer_AttachMenu { get { return Keys.GetString("DescriptionAttributeCoolMenuOrganizer_AttachMenu"); } }

        public static string DescriptionAttributeTitleColor { get { return Keys.GetString("DescriptionAttributeTitleColor"); } }

        public static string DescriptionAttributeStripLine_TitleColor { get { return Keys.GetString("DescriptionAttributeStripLine_TitleColor"); } }

        public static string DescriptionAttributeLegend_TitleColor { get { return Keys.GetString("DescriptionAttributeLegend_TitleColor"); } }

        public static string DescriptionAttributeTitles { get { return Keys.GetString("DescriptionAttributeTitles"); } }

        public static string DescriptionAttributeChart_UI { get { return Keys.GetString("DescriptionAttributeChart_UI"); } }

        public static string DescriptionAttributeUI3 { get { return Keys.GetString("DescriptionAttributeUI3"); } }

        public static string DescriptionAttributeCoolBarComboBox_OnTextChanged { get { return Keys.GetString("DescriptionAttributeCoolBarComboBox_OnTextChanged"); } }

        public static string DescriptionAttributeCoolBarTextBoxControl_OnTextChanged { get { return Keys.GetString("DescriptionAttributeCoolBarTextBoxControl_OnTextChanged"); } }

        public static string DescriptionAttributeCoolBarTextBox_OnTextChanged { get { return Keys.GetString("DescriptionAttributeCoolBarTextBox_OnTextChanged"); } }

        public static string DescriptionAttributeCoolBarComboBoxControl_OnTextChanged { get { return Keys.GetString("DescriptionAttributeCoolBarComboBoxControl_OnTextChanged"); } }

        public static string DescriptionAttributeFontHelper_FontHelper { get { return Keys.GetString("DescriptionAttributeFontHelper_FontHelper"); } }

        public static string DescriptionAttributePolygonAnnotation_PolygonAnnotation { get { return Keys.GetString("DescriptionAttributePolygonAnnotation_PolygonAnnotation"); } }

        public static string DescriptionAttributeLabel_IntervalType { get { return Keys.GetString("DescriptionAttributeLabel_IntervalType"); } }

        public static string DescriptionAttributeIntervalType3 { get { return Keys.GetString("DescriptionAttributeIntervalType3"); } }

        public static string DescriptionAttributeIntervalType4 { get { return Keys.GetString("DescriptionAttributeIntervalType4"); } }

        public static string DescriptionAttributeStripLine_IntervalType { get { return Keys.GetString("DescriptionAttributeStripLine_IntervalType"); } }

        public static string DescriptionAttributeAxisScaleSegment_IntervalType { get { return Keys.GetString("DescriptionAttributeAxisScaleSegment_IntervalType"); } }

        public static string DescriptionAttributeCursor_IntervalType { get { return Keys.GetString("DescriptionAttributeCursor_IntervalType"); } }

        public static string DescriptionAttributeCoolMenuOrganizer_SeparatorColor { get { return Keys.GetString("DescriptionAttributeCoolMenuOrganizer_SeparatorColor"); } }

        public static string DescriptionAttributeLegendItem_SeparatorColor { get { return Keys.GetString("DescriptionAttributeLegendItem_SeparatorColor"); } }

        public static string DescriptionAttributeSelectionManagerExtended_MouseButtonToSelectElement { get { return Keys.GetString("DescriptionAttributeSelectionManagerExtended_MouseButtonToSelectElement"); } }

        public static string DescriptionAttributeTripleResolutionImage_OnImageChanged { get { return Keys.GetString("DescriptionAttributeTripleResolutionImage_OnImageChanged"); } }

        public static string DescriptionAttributeCommandName { get { return Keys.GetString("DescriptionAttributeCommandName"); } }

        public static string DescriptionAttributeCommandUIItem_CommandName { get { return Keys.GetString("DescriptionAttributeCommandUIItem_CommandName"); } }

        public static string DescriptionAttributeSeries_YValuesPerPoint { get { return Keys.GetString("DescriptionAttributeSeries_YValuesPerPoint"); } }

        public static string DescriptionAttributeBorderSkinAttributes_FrameBackHatchStyle { get { return Keys.GetString("DescriptionAttributeBorderSkinAttributes_FrameBackHatchStyle"); } }

        public static string DescriptionAttributeChartEvent_PrePaint { get { return Keys.GetString("DescriptionAttributeChartEvent_PrePaint"); } }

        /// <summary>
        /// ChartEvent_PrePaint and ChartEvent2_PrePaint differ only by the digit inside the
        /// literal. Copying one line to add another needs both the property name and the literal
        /// changed together.
        /// </summary>
        public static string DescriptionAttributeChartEvent2_PrePaint { get { return Keys.GetString("DescriptionAttributeChartEvent2_PrePaint"); } }

        public static string DescriptionAttributeLegendHref { get { return Keys.GetString("DescriptionAttributeLegendHref"); } }

        /// <summary>
        /// The eight Contains properties in this run are separate lookups that differ only in the
        /// prefix before the underscore. Each returns only the text stored under its own full key.
        /// </summary>
        public static string DescriptionAttributeCoolBarSimpleCollection_Contains { get { return Keys.GetString("DescriptionAttributeCoolBarSimpleCollection_Contains"); } }

        public static string DescriptionAttributeCoolBarDockDictionary_Contains { get { return Keys.GetString("DescriptionAttributeCoolBarDockDictionary_Contains"); } }

        public static string DescriptionAttributeCoolBarItemCollection_Contains { get { return Keys.GetString("DescriptionAttributeCoolBarItemCollection_Contains"); } }

        public static string DescriptionAttributeCoolBarCollection_Contains { get { return Keys.GetString("DescriptionAttributeCoolBarCollection_Contains"); } }

        public static string DescriptionAttributeCoolBarRectangleCollection_Contains { get { return Keys.GetString("DescriptionAttributeCoolBarRectangleCollection_Contains"); } }

        public static string DescriptionAttributeCoolBarSlotCollection_Contains { get { return Keys.GetString("DescriptionAttributeCoolBarSlotCollection_Contains"); } }

        public static string DescriptionAttributeCoolBarItemDictionary_Contains { get { return Keys.GetString("DescriptionAttributeCoolBarItemDictionary_Contains"); } }

        public static string DescriptionAttributeCoolBarDictionary_Contains { get { return Keys.GetString("DescriptionAttributeCoolBarDictionary_Contains"); } }

        public static string DescriptionAttributeCustomLabel_ImageHref { get { return Keys.GetString("DescriptionAttributeCustomLabel_ImageHref"); } }

        public static string DescriptionAttributeLabel_Format { get { return Keys.GetString("DescriptionAttributeLabel_Format"); } }

        public static string DescriptionAttributeChartSerializer_Format { get { return Keys.GetString("DescriptionAttributeChartSerializer_Format"); } }

        public static string DescriptionAttributeChartMirror_AreaSmartLabels { get { return Keys.GetString("DescriptionAttributeChartMirror_AreaSmartLabels"); } }

        public static string DescriptionAttributeStripLines { get { return Keys.GetString("DescriptionAttributeStripLines"); } }

        public static string DescriptionAttributeChart_ViewStateData { get { return Keys.GetString("DescriptionAttributeChart_ViewStateData"); } }

        public static string DescriptionAttributeChartMirror_TickMarksEnabled { get { return Keys.GetString("DescriptionAttributeChartMirror_TickMarksEnabled"); } }

        public static string DescriptionAttributeTripleResolutionImage_ListImage { get { return Keys.GetString("DescriptionAttributeTripleResolutionImage_ListImage"); } }

        public static string DescriptionAttributeTitle_DockOffset { get { return Keys.GetString("DescriptionAttributeTitle_DockOffset"); } }

        public static string DescriptionAttributeAnchorDataPoint { get { return Keys.GetString("DescriptionAttributeAnchorDataPoint"); } }

        public static string DescriptionAttributeLabelFormat { get { return Keys.GetString("DescriptionAttributeLabelFormat"); } }

        public static string DescriptionAttributeSuppressExceptions { get { return Keys.GetString("DescriptionAttributeSuppressExceptions"); } }

        public static string DescriptionAttributeTripleResolutionImage_IconImage { get { return Keys.GetString("DescriptionAttributeTripleResolutionImage_IconImage"); } }

        public static string DescriptionAttributeSeries_EmptyPointStyle { get { return Keys.GetString("DescriptionAttributeSeries_EmptyPointStyle"); } }

        public static string DescriptionAttributeChartEvent_LoadState { get { return Keys.GetString("DescriptionAttributeChartEvent_LoadState"); } }

        public static string DescriptionAttributeChart_GetCommand { get { return Keys.GetString("DescriptionAttributeChart_GetCommand"); } }

        public static string DescriptionAttributeChartUI_GetCommand { get { return Keys.GetString("DescriptionAttributeChartUI_GetCommand"); } }

        public static string DescriptionAttributeCustomAttributes { get { return Keys.GetString("DescriptionAttributeCustomAttributes"); } }

        public static string DescriptionAttributeChartArea_BackImage { get { return Keys.GetString("DescriptionAttributeChartArea_BackImage"); } }

        /// <summary>
        /// BackImage3 and BackImage6 are standalone keys alongside the prefixed BackImage keys
        /// around them. Each getter still does only the single call with its own literal.
        /// </summary>
        public static string DescriptionAttributeBackImage3 { get { return Keys.GetString("DescriptionAttributeBackImage3"); } }

        public static string DescriptionAttributeStripLine_BackImage { get { return Keys.GetString("DescriptionAttributeStripLine_BackImage"); } }

        public static string DescriptionAttributeTitle_BackImage { get { return Keys.GetString("DescriptionAttributeTitle_BackImage"); } }

        public static string DescriptionAttributeBackImage6 { get { return Keys.GetString("DescriptionAttributeBackImage6"); } }

        public static string DescriptionAttributeLegend_BackImage { get { return Keys.GetString("DescriptionAttributeLegend_BackImage"); } }

        public static string DescriptionAttributeChartMirror_LegendPlacement { get { return Keys.GetString("DescriptionAttributeChartMirror_LegendPlacement"); } }

        public static string DescriptionAttributeLegendCellCollection_LegendCellCollection { get { return Keys.GetString("DescriptionAttributeLegendCellCollection_LegendCellCollection"); } }

        public static string DescriptionAttributeCoolMenuOrganizerEvent_OrganizerPropertyChanged { get { return Keys.GetString("DescriptionAttributeCoolMenuOrganizerEvent_OrganizerPropertyChanged"); } }

        public static string DescriptionAttributeCoolMenuOrganizer_SetItemImageIndex { get { return Keys.GetString("DescriptionAttributeCoolMenuOrganizer_SetItemImageIndex"); } }

        public static string DescriptionAttributeCoolBarDock_Slots { get { return Keys.GetString("DescriptionAttributeCoolBarDock_Slots"); } }

        public static string DescriptionAttributeCustomLabelsCollection_CustomLabelsCollection { get { return Keys.GetString("DescriptionAttributeCustomLabelsCollection_CustomLabelsCollection"); } }

        public static string DescriptionAttributeChart_ChartData { get { return Keys.GetString("DescriptionAttributeChart_ChartData"); } }

        public static string DescriptionAttributeFadingAnimation_StartFillColor { get { return Keys.GetString("DescriptionAttributeFadingAnimation_StartFillColor"); } }

        public static string DescriptionAttributeCommand_SupportedElements { get { return Keys.GetString("DescriptionAttributeCommand_SupportedElements"); } }

        public static string DescriptionAttributeCustomLabel_MarkColor { get { return Keys.GetString("DescriptionAttributeCustomLabel_MarkColor"); } }

        public static string DescriptionAttributePalette { get { return Keys.GetString("DescriptionAttributePalette"); } }

        public static string DescriptionAttributeChartEvent_AxisViewZoomReset { get { return Keys.GetString("DescriptionAttributeChartEvent_AxisViewZoomReset"); } }

        public static string DescriptionAttributeScaleBreakStyle { get { return Keys.GetString("DescriptionAttributeScaleBreakStyle"); } }

        /// <summary>
        /// The Insert properties follow the same one-call pattern as the Contains group, keyed per
        /// collection prefix. Adding another means one more property whose literal copies its name.
        /// </summary>
        public static string DescriptionAttributeCoolBarSimpleCollection_Insert { get { return Keys.GetString("DescriptionAttributeCoolBarSimpleCollection_Insert"); } }

        public static string DescriptionAttributeCoolBarSlotCollection_Insert { get { return Keys.GetString("DescriptionAttributeCoolBarSlotCollection_Insert"); } }

        public static string DescriptionAttributeCoolBarItemCollection_Insert { get { return Keys.GetString("DescriptionAttributeCoolBarItemCollection_Insert"); } }

        public static string DescriptionAttributeCoolBarCollection_Insert { get { return Keys.GetString("DescriptionAttributeCoolBarCollection_Insert"); } }

        public static string DescriptionAttributeCoolBarRectangleCollection_Insert { get { return Keys.GetString("DescriptionAttributeCoolBarRectangleCollection_Insert"); } }

        public static string DescriptionAttributeCoolBarTextBox_CoolBarTextBox { get { return Keys.GetString("DescriptionAttributeCoolBarTextBox_CoolBarTextBox"); } }

        public static string DescriptionAttributeSelectionManagerExtended_MouseButtonToSelectCollection { get { return Keys.GetString("DescriptionAttributeSelectionManagerExtended_MouseButtonToSelectCollection"); } }

        public static string DescriptionAttributeChart_ImageUrl { get { return Keys.GetString("DescriptionAttributeChart_ImageUrl"); } }

        public static string DescriptionAttributeLegendItem_MarkerImage { get { return Keys.GetString("DescriptionAttributeLegendItem_MarkerImage"); } }

        public static string DescriptionAttributeMarkerImage3 { get { return Keys.GetString("DescriptionAttributeMarkerImage3"); } }

        public static string DescriptionAttributeLegend_InterlacedRowsColor { get { return Keys.GetString("DescriptionAttributeLegend_InterlacedRowsColor"); } }

        public static string DescriptionAttributeLegendCellColumn_ColumnType { get { return Keys.GetString("DescriptionAttributeLegendCellColumn_ColumnType"); } }

        public static string DescriptionAttributeCoolBarButtonControl_Latched { get { return Keys.GetString("DescriptionAttributeCoolBarButtonControl_Latched"); } }

        /// <summary>
        /// The key literal is kept exactly as the property name, including its prefix. Shortening
        /// or rewording either one alone breaks the name-to-key match that the rest of this class
        /// keeps.
        /// </summary>
        public static string DescriptionAttributeDundasNumericEditor_Decimals { get { return Keys.GetString("DescriptionAttributeDundasNumericEditor_Decimals"); } }

        public static string DescriptionAttributeChartArea_AlignOrientation { get { return Keys.GetString("DescriptionAttributeChartArea_AlignOrientation"); } }

        public static string DescriptionAttributeEnableTooltip { get { return Keys.GetString("DescriptionAttributeEnableTooltip"); } }

        public static string DescriptionAttributeChart_SoftShadows { get { return Keys.GetString("DescriptionAttributeChart_SoftShadows"); } }

        public static string DescriptionAttributeSoftShadows3 { get { return Keys.GetString("DescriptionAttributeSoftShadows3"); } }

        public static string DescriptionAttributeCoolBarComboBox_RaiseSelectedIndexChangedEvent { get { return Keys.GetString("DescriptionAttributeCoolBarComboBox_RaiseSelectedIndexChangedEvent"); } }

        public static string DescriptionAttributeTripleResolutionImage_ThumbnailImage { get { return Keys.GetString("DescriptionAttributeTripleResolutionImage_ThumbnailImage"); } }

        /// <summary>
        /// The last property follows the same single-call pattern as every other member in this
        /// class, and no further members or logic follow it.
        /// </summary>
        public static string DescriptionAttributeChartUI_ContextMenu { get { return Keys.GetString("DescriptionAttributeChartUI_ContextMenu"); } }
    }
}
