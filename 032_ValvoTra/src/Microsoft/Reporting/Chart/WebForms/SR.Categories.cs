/*
 * Supplies the chart control's text as static members of SR, each getting its string from
 * Keys.GetString with a key literal spelled the same as the member's own name. The read-only
 * properties cover entries keyed with a DescriptionAttribute or CategoryAttribute prefix, an
 * accessibility name and a format error string. The static methods near the end build exception
 * messages and pass caller-supplied values to Keys.GetString after the key. No member stores its
 * result in a field, so every read or call does a fresh lookup and returns whatever Keys.GetString
 * gives at that moment.
 */
using System.CodeDom.Compiler;
using System.Resources;



namespace Microsoft.Reporting.Chart.WebForms
{
    internal partial class SR
    {
        /// <summary>
        /// Each getter in this run passes its key literal unchanged to Keys.GetString and returns
        /// that value directly, with nothing cached. Lookup rests only on the literal, not on the
        /// property name. Renaming a property leaves the entry it reads unchanged. Editing the
        /// literal switches it to another entry, and the property and key then no longer match by
        /// sight, which the rest of the class relies on for reading the code.
        /// </summary>
        public static string DescriptionAttributeCoolBarSeparator_CoolBarSeparator { get { return Keys.GetString("DescriptionAttributeCoolBarSeparator_CoolBarSeparator"); } }
        public static string DescriptionAttributeCoolBarComboBox_CoolBarComboBox { get { return Keys.GetString("DescriptionAttributeCoolBarComboBox_CoolBarComboBox"); } }
        public static string DescriptionAttributePrintingManager_PrintDocument { get { return Keys.GetString("DescriptionAttributePrintingManager_PrintDocument"); } }
        /// <summary>
        /// Keys come in two shapes in this class: a bare name such as this one, and a Type_Member
        /// form such as the surrounding lines. To this code both are plain distinct strings. The
        /// underscore only makes the key different and carries no meaning the getter acts on.
        /// </summary>
        public static string DescriptionAttributeMinimum { get { return Keys.GetString("DescriptionAttributeMinimum"); } }
        public static string DescriptionAttributeCoolBarButtonControl_CoolBarButtonControl { get { return Keys.GetString("DescriptionAttributeCoolBarButtonControl_CoolBarButtonControl"); } }
        public static string DescriptionAttributeAxisScaleSegment_ScaleMaximum { get { return Keys.GetString("DescriptionAttributeAxisScaleSegment_ScaleMaximum"); } }
        public static string DescriptionAttributeCoolMenuItemInfo_ImageRectangle { get { return Keys.GetString("DescriptionAttributeCoolMenuItemInfo_ImageRectangle"); } }
        public static string DescriptionAttributeCoolBarDictionary_CoolBarDictionary { get { return Keys.GetString("DescriptionAttributeCoolBarDictionary_CoolBarDictionary"); } }
        public static string DescriptionAttributeScrollBarEventArgs_MousePositionX { get { return Keys.GetString("DescriptionAttributeScrollBarEventArgs_MousePositionX"); } }
        /// <summary>
        /// Every property here reads its own key. Entries that share a member-like suffix, such as
        /// the several Alignment or Text ones further on, never share a lookup, so changing the
        /// text behind one key leaves its neighbours as they are.
        /// </summary>
        public static string DescriptionAttributeLabel_TruncatedLabels { get { return Keys.GetString("DescriptionAttributeLabel_TruncatedLabels"); } }
        public static string DescriptionAttributeCoolMenuItem_RaiseItemPropertyChangedEvent { get { return Keys.GetString("DescriptionAttributeCoolMenuItem_RaiseItemPropertyChangedEvent"); } }
        public static string DescriptionAttributeCoolMenuOrganizer_ImageBackgroundColor { get { return Keys.GetString("DescriptionAttributeCoolMenuOrganizer_ImageBackgroundColor"); } }
        public static string DescriptionAttributeCustomLabel_GridTicks { get { return Keys.GetString("DescriptionAttributeCustomLabel_GridTicks"); } }
        public static string DescriptionAttributeCoolBarSlotCollection_CoolBarSlotCollection { get { return Keys.GetString("DescriptionAttributeCoolBarSlotCollection_CoolBarSlotCollection"); } }
        public static string DescriptionAttributeLegendCellColumn_HeaderBackColor { get { return Keys.GetString("DescriptionAttributeLegendCellColumn_HeaderBackColor"); } }
        /// <summary>
        /// This key and the TitleAlwaysHorizontal3 key on the next line are separate entries. The
        /// trailing digit is part of the literal, so dropping or changing it in either getter would
        /// make that property read a different entry, or none that exists.
        /// </summary>
        public static string DescriptionAttributeTitle_TitleAlwaysHorizontal { get { return Keys.GetString("DescriptionAttributeTitle_TitleAlwaysHorizontal"); } }
        public static string DescriptionAttributeTitleAlwaysHorizontal3 { get { return Keys.GetString("DescriptionAttributeTitleAlwaysHorizontal3"); } }
        public static string DescriptionAttributeResultOutputType_ResultOutputType { get { return Keys.GetString("DescriptionAttributeResultOutputType_ResultOutputType"); } }
        /// <summary>
        /// The seven alignment getters from here through DescriptionAttributeAlignment8 each pass a
        /// different key: ImageAnnotation_, LegendCellColumn_, Title_, LegendCell_ and Legend_
        /// prefixes, then Alignment7 and Alignment8. A caller has to choose the property whose key
        /// fits the element it labels, because editing one entry affects only that one.
        /// </summary>
        public static string DescriptionAttributeImageAnnotation_Alignment { get { return Keys.GetString("DescriptionAttributeImageAnnotation_Alignment"); } }
        public static string DescriptionAttributeLegendCellColumn_Alignment { get { return Keys.GetString("DescriptionAttributeLegendCellColumn_Alignment"); } }
        public static string DescriptionAttributeTitle_Alignment { get { return Keys.GetString("DescriptionAttributeTitle_Alignment"); } }
        public static string DescriptionAttributeLegendCell_Alignment { get { return Keys.GetString("DescriptionAttributeLegendCell_Alignment"); } }
        public static string DescriptionAttributeLegend_Alignment { get { return Keys.GetString("DescriptionAttributeLegend_Alignment"); } }
        /// <summary>
        /// The numeric suffixes on Alignment7 and Alignment8 appear in the literal exactly as in
        /// the property name. Lookup uses them verbatim, so these two read entries distinct from
        /// each other and from the prefixed alignment keys above.
        /// </summary>
        public static string DescriptionAttributeAlignment7 { get { return Keys.GetString("DescriptionAttributeAlignment7"); } }
        public static string DescriptionAttributeAlignment8 { get { return Keys.GetString("DescriptionAttributeAlignment8"); } }
        /// <summary>
        /// Like every other getter here, this returns only the text looked up for its key. The
        /// property has no setter and keeps no state.
        /// </summary>
        public static string DescriptionAttributeChart_LicenseData { get { return Keys.GetString("DescriptionAttributeChart_LicenseData"); } }
        public static string DescriptionAttributeChartEvent_ToolbarMouseMoved { get { return Keys.GetString("DescriptionAttributeChartEvent_ToolbarMouseMoved"); } }
        public static string DescriptionAttributeChart_OnCustomizeMapAreas { get { return Keys.GetString("DescriptionAttributeChart_OnCustomizeMapAreas"); } }
        public static string DescriptionAttributeSubAxis_LocationOffset { get { return Keys.GetString("DescriptionAttributeSubAxis_LocationOffset"); } }
        public static string DescriptionAttributeLegendItemsCollection_LegendItemsCollection { get { return Keys.GetString("DescriptionAttributeLegendItemsCollection_LegendItemsCollection"); } }
        public static string DescriptionAttributeLegendCellColumn_MinimumWidth { get { return Keys.GetString("DescriptionAttributeLegendCellColumn_MinimumWidth"); } }
        public static string DescriptionAttributeAnimatedElements { get { return Keys.GetString("DescriptionAttributeAnimatedElements"); } }
        public static string DescriptionAttributeSelectionPointsStyle_SelectionPointsStyle { get { return Keys.GetString("DescriptionAttributeSelectionPointsStyle_SelectionPointsStyle"); } }
        /// <summary>
        /// The suffix 3 makes this a separate key from SelectionPointsStyle_SelectionPointsStyle on
        /// the line above. Each of the two properties always reads its own entry.
        /// </summary>
        public static string DescriptionAttributeSelectionPointsStyle3 { get { return Keys.GetString("DescriptionAttributeSelectionPointsStyle3"); } }
        public static string DescriptionAttributeChartUI_ToolBar { get { return Keys.GetString("DescriptionAttributeChartUI_ToolBar"); } }
        public static string DescriptionAttributeChart_AnimationDuration { get { return Keys.GetString("DescriptionAttributeChart_AnimationDuration"); } }
        /// <summary>
        /// DescriptionAttributeAxisY and DescriptionAttributeChartArea_AxisY are two keys, one bare
        /// and one prefixed. Code that wants the chart-area form must use the second property,
        /// since nothing here falls back from one key to the other.
        /// </summary>
        public static string DescriptionAttributeAxisY { get { return Keys.GetString("DescriptionAttributeAxisY"); } }
        public static string DescriptionAttributeChartArea_AxisY { get { return Keys.GetString("DescriptionAttributeChartArea_AxisY"); } }
        /// <summary>
        /// Four font keys follow from here: a bare TextFont, an ImageAnnotation_ prefixed one, and
        /// TextFont4 and TextFont5 with digits in the literal. No getter derives its key from
        /// another, so each lookup stands alone.
        /// </summary>
        public static string DescriptionAttributeTextFont { get { return Keys.GetString("DescriptionAttributeTextFont"); } }
        public static string DescriptionAttributeImageAnnotation_TextFont { get { return Keys.GetString("DescriptionAttributeImageAnnotation_TextFont"); } }
        public static string DescriptionAttributeTextFont4 { get { return Keys.GetString("DescriptionAttributeTextFont4"); } }
        public static string DescriptionAttributeTextFont5 { get { return Keys.GetString("DescriptionAttributeTextFont5"); } }
        public static string DescriptionAttributeAxisDataView_SizeType { get { return Keys.GetString("DescriptionAttributeAxisDataView_SizeType"); } }
        public static string DescriptionAttributeMinMovingDistance { get { return Keys.GetString("DescriptionAttributeMinMovingDistance"); } }
        public static string DescriptionAttributeChartArea_CursorX { get { return Keys.GetString("DescriptionAttributeChartArea_CursorX"); } }
        public static string DescriptionAttributeAxisDataView_SmallScrollMinSize { get { return Keys.GetString("DescriptionAttributeAxisDataView_SmallScrollMinSize"); } }
        public static string DescriptionAttributeAxisDataView_SmallScrollMinSizeType { get { return Keys.GetString("DescriptionAttributeAxisDataView_SmallScrollMinSizeType"); } }
        public static string DescriptionAttributeCalloutLineStyle { get { return Keys.GetString("DescriptionAttributeCalloutLineStyle"); } }
        public static string DescriptionAttributeChart_Edition { get { return Keys.GetString("DescriptionAttributeChart_Edition"); } }
        public static string DescriptionAttributeAntiAliasing { get { return Keys.GetString("DescriptionAttributeAntiAliasing"); } }
        public static string DescriptionAttributeAxisScrollBar_ButtonColor { get { return Keys.GetString("DescriptionAttributeAxisScrollBar_ButtonColor"); } }
        public static string DescriptionAttributeArea3DStyle { get { return Keys.GetString("DescriptionAttributeArea3DStyle"); } }
        /// <summary>
        /// Three keys end in Chart: the bare DescriptionAttributeChart, Chart_Chart and
        /// ChartToolBar_Chart. They are separate lookups even though the names look alike, so
        /// swapping one property for another changes which entry the caller gets.
        /// </summary>
        public static string DescriptionAttributeChart { get { return Keys.GetString("DescriptionAttributeChart"); } }
        public static string DescriptionAttributeChart_Chart { get { return Keys.GetString("DescriptionAttributeChart_Chart"); } }
        public static string DescriptionAttributeChartToolBar_Chart { get { return Keys.GetString("DescriptionAttributeChartToolBar_Chart"); } }
        /// <summary>
        /// The ChartToolBar_PageColor and BorderSkinAttributes_PageColor getters pass different
        /// literals and read different entries, though both end in PageColor.
        /// </summary>
        public static string DescriptionAttributeChartToolBar_PageColor { get { return Keys.GetString("DescriptionAttributeChartToolBar_PageColor"); } }
        public static string DescriptionAttributeBorderSkinAttributes_PageColor { get { return Keys.GetString("DescriptionAttributeBorderSkinAttributes_PageColor"); } }
        public static string DescriptionAttributeCoolMenuOrganizer_SelectedFocusColor { get { return Keys.GetString("DescriptionAttributeCoolMenuOrganizer_SelectedFocusColor"); } }
        public static string DescriptionAttributeChartMirror_ShowLegend { get { return Keys.GetString("DescriptionAttributeChartMirror_ShowLegend"); } }
        public static string DescriptionAttributeGrowingAnimation_GrowingAnimation { get { return Keys.GetString("DescriptionAttributeGrowingAnimation_GrowingAnimation"); } }
        public static string DescriptionAttributeDataPoint_DataPoint { get { return Keys.GetString("DescriptionAttributeDataPoint_DataPoint"); } }
        public static string DescriptionAttributeChartArea3DStyle_Light { get { return Keys.GetString("DescriptionAttributeChartArea3DStyle_Light"); } }
        public static string DescriptionAttributeDataPointAttributes_DataPointAttributes { get { return Keys.GetString("DescriptionAttributeDataPointAttributes_DataPointAttributes"); } }
        public static string DescriptionAttributeLegend_AutoFitText { get { return Keys.GetString("DescriptionAttributeLegend_AutoFitText"); } }
        public static string DescriptionAttributeChart_ForeColor { get { return Keys.GetString("DescriptionAttributeChart_ForeColor"); } }
        public static string DescriptionAttributeAllowTextEditing { get { return Keys.GetString("DescriptionAttributeAllowTextEditing"); } }
        /// <summary>
        /// Seven Text getters run from here to ToolTipEventArgs_Text, one of them the bare numbered
        /// Text4. Each passes its own literal. The AllowTextEditing and Multiline keys around them
        /// are separate as well, so no two of these properties read the same entry.
        /// </summary>
        public static string DescriptionAttributeCustomLabel_Text { get { return Keys.GetString("DescriptionAttributeCustomLabel_Text"); } }
        public static string DescriptionAttributeLegendCell_Text { get { return Keys.GetString("DescriptionAttributeLegendCell_Text"); } }
        public static string DescriptionAttributeText4 { get { return Keys.GetString("DescriptionAttributeText4"); } }
        public static string DescriptionAttributeTitle_Text { get { return Keys.GetString("DescriptionAttributeTitle_Text"); } }
        public static string DescriptionAttributeLegendCellColumn_Text { get { return Keys.GetString("DescriptionAttributeLegendCellColumn_Text"); } }
        public static string DescriptionAttributeCommand_Text { get { return Keys.GetString("DescriptionAttributeCommand_Text"); } }
        public static string DescriptionAttributeToolTipEventArgs_Text { get { return Keys.GetString("DescriptionAttributeToolTipEventArgs_Text"); } }
        public static string DescriptionAttributeMultiline { get { return Keys.GetString("DescriptionAttributeMultiline"); } }
        public static string DescriptionAttributeChartEvent_CommandFiring { get { return Keys.GetString("DescriptionAttributeChartEvent_CommandFiring"); } }
        public static string DescriptionAttributeTextAnnotation_TextAnnotation { get { return Keys.GetString("DescriptionAttributeTextAnnotation_TextAnnotation"); } }
        /// <summary>
        /// Command_ToggleGroupId, the bare DescriptionAttributeCommand and CommandUIItem_Command
        /// below are three unrelated keys to this code. Only the literal in each getter decides the
        /// lookup.
        /// </summary>
        public static string DescriptionAttributeCommand_ToggleGroupId { get { return Keys.GetString("DescriptionAttributeCommand_ToggleGroupId"); } }
        /// <summary>
        /// The two _Property keys on this line and the next differ only in prefix, and each getter
        /// passes its own prefix in the literal.
        /// </summary>
        public static string DescriptionAttributeOrganizerPropertyChangedEventArgs_Property { get { return Keys.GetString("DescriptionAttributeOrganizerPropertyChangedEventArgs_Property"); } }
        public static string DescriptionAttributeItemPropertyChangedEventArgs_Property { get { return Keys.GetString("DescriptionAttributeItemPropertyChangedEventArgs_Property"); } }
        public static string DescriptionAttributeCommand { get { return Keys.GetString("DescriptionAttributeCommand"); } }
        public static string DescriptionAttributeCommandUIItem_Command { get { return Keys.GetString("DescriptionAttributeCommandUIItem_Command"); } }
        public static string DescriptionAttributeChartUI_SelectedChartObject { get { return Keys.GetString("DescriptionAttributeChartUI_SelectedChartObject"); } }
        public static string DescriptionAttributeClipToChartArea { get { return Keys.GetString("DescriptionAttributeClipToChartArea"); } }
        public static string DescriptionAttributeAnnotationGroup_ClipToChartArea { get { return Keys.GetString("DescriptionAttributeAnnotationGroup_ClipToChartArea"); } }
        public static string DescriptionAttributeChartEvent_BackPaint { get { return Keys.GetString("DescriptionAttributeChartEvent_BackPaint"); } }
        public static string DescriptionAttributeSeries_YValueType { get { return Keys.GetString("DescriptionAttributeSeries_YValueType"); } }
        public static string DescriptionAttributeInternalIntervalType { get { return Keys.GetString("DescriptionAttributeInternalIntervalType"); } }
        public static string DescriptionAttributeCalloutAnnotation_CalloutAnchorCap { get { return Keys.GetString("DescriptionAttributeCalloutAnnotation_CalloutAnchorCap"); } }
        public static string DescriptionAttributeLogarithmic { get { return Keys.GetString("DescriptionAttributeLogarithmic"); } }
        public static string DescriptionAttributeElements { get { return Keys.GetString("DescriptionAttributeElements"); } }
        /// <summary>
        /// The ComboBox and TextBox RaiseTextChangedEvent keys read separate entries. Changing the
        /// prefix in either literal would point that getter at a different key.
        /// </summary>
        public static string DescriptionAttributeCoolBarComboBox_RaiseTextChangedEvent { get { return Keys.GetString("DescriptionAttributeCoolBarComboBox_RaiseTextChangedEvent"); } }
        public static string DescriptionAttributeCoolBarTextBox_RaiseTextChangedEvent { get { return Keys.GetString("DescriptionAttributeCoolBarTextBox_RaiseTextChangedEvent"); } }
        public static string DescriptionAttributeLegend_ItemColumnSpacing { get { return Keys.GetString("DescriptionAttributeLegend_ItemColumnSpacing"); } }
        public static string DescriptionAttributeCompanyName { get { return Keys.GetString("DescriptionAttributeCompanyName"); } }
        public static string DescriptionAttributeMarksNextToAxis { get { return Keys.GetString("DescriptionAttributeMarksNextToAxis"); } }
        public static string DescriptionAttributeCoolMenuOrganizer_DisplayingText { get { return Keys.GetString("DescriptionAttributeCoolMenuOrganizer_DisplayingText"); } }
        public static string DescriptionAttributeChartEvent_SelectionRangeChanged { get { return Keys.GetString("DescriptionAttributeChartEvent_SelectionRangeChanged"); } }
        public static string DescriptionAttributeCoolMenuItemInfo_AcceleratorRectangle { get { return Keys.GetString("DescriptionAttributeCoolMenuItemInfo_AcceleratorRectangle"); } }
        public static string DescriptionAttributeDataPointCollection_DataPointCollection { get { return Keys.GetString("DescriptionAttributeDataPointCollection_DataPointCollection"); } }
        /// <summary>
        /// The literal is copied exactly from the property name, prefix and all, and Keys.GetString
        /// receives it unaltered.
        /// </summary>
        public static string DescriptionAttributeDundasNumericEditor_MinValue { get { return Keys.GetString("DescriptionAttributeDundasNumericEditor_MinValue"); } }
        public static string DescriptionAttributeTitleCollection_TitleCollection { get { return Keys.GetString("DescriptionAttributeTitleCollection_TitleCollection"); } }
        public static string DescriptionAttributeHorizontalLineAnnotation_HorizontalLineAnnotation { get { return Keys.GetString("DescriptionAttributeHorizontalLineAnnotation_HorizontalLineAnnotation"); } }
        public static string DescriptionAttributeCoolBarTextBoxControl_TextBox { get { return Keys.GetString("DescriptionAttributeCoolBarTextBoxControl_TextBox"); } }
        public static string DescriptionAttributeChartToolBar_BorderSkinStyle { get { return Keys.GetString("DescriptionAttributeChartToolBar_BorderSkinStyle"); } }
        public static string DescriptionAttributeLegendCellColumn_HeaderColor { get { return Keys.GetString("DescriptionAttributeLegendCellColumn_HeaderColor"); } }
        public static string DescriptionAttributeLegendCell_LegendCell { get { return Keys.GetString("DescriptionAttributeLegendCell_LegendCell"); } }
        public static string DescriptionAttributeDataPoint_ToolTip { get { return Keys.GetString("DescriptionAttributeDataPoint_ToolTip"); } }
        public static string DescriptionAttributeChart_DataSetName { get { return Keys.GetString("DescriptionAttributeChart_DataSetName"); } }
        /// <summary>
        /// DynamicWidth and DynamicHeight on this line and the next are independent keys, each read
        /// on every access with no shared result between them.
        /// </summary>
        public static string DescriptionAttributeChart_DynamicWidth { get { return Keys.GetString("DescriptionAttributeChart_DynamicWidth"); } }
        public static string DescriptionAttributeChart_DynamicHeight { get { return Keys.GetString("DescriptionAttributeChart_DynamicHeight"); } }
        /// <summary>
        /// These four BackImage getters (Position, Source, MIMEType, Value) end the
        /// DescriptionAttribute section. The mixed-case MIMEType part is written into the literal
        /// just as it appears in the property name.
        /// </summary>
        public static string DescriptionAttributeBackImagePosition { get { return Keys.GetString("DescriptionAttributeBackImagePosition"); } }
        public static string DescriptionAttributeBackImageSource { get { return Keys.GetString("DescriptionAttributeBackImageSource"); } }
        public static string DescriptionAttributeBackImageMIMEType { get { return Keys.GetString("DescriptionAttributeBackImageMIMEType"); } }
        public static string DescriptionAttributeBackImageValue { get { return Keys.GetString("DescriptionAttributeBackImageValue"); } }
        /// <summary>
        /// The getters from here through CategoryAttributeAnchorAxes pass keys with the
        /// CategoryAttribute prefix, not DescriptionAttribute. Otherwise they keep the same
        /// pattern: key literal equal to the property name, result returned without caching.
        /// </summary>
        public static string CategoryAttributeStateManagement { get { return Keys.GetString("CategoryAttributeStateManagement"); } }
        public static string CategoryAttributeCellColumns { get { return Keys.GetString("CategoryAttributeCellColumns"); } }
        public static string CategoryAttributeAxis { get { return Keys.GetString("CategoryAttributeAxis"); } }
        public static string CategoryAttributeUserInterface { get { return Keys.GetString("CategoryAttributeUserInterface"); } }
        public static string CategoryAttributeEditing { get { return Keys.GetString("CategoryAttributeEditing"); } }
        public static string CategoryAttributeSize { get { return Keys.GetString("CategoryAttributeSize"); } }
        public static string CategoryAttributePosition { get { return Keys.GetString("CategoryAttributePosition"); } }
        /// <summary>
        /// CategoryAttributeViewState and CategoryAttributeStateManagement above are two different
        /// keys. Each getter reads only its own entry.
        /// </summary>
        public static string CategoryAttributeViewState { get { return Keys.GetString("CategoryAttributeViewState"); } }
        public static string CategoryAttributeInterval { get { return Keys.GetString("CategoryAttributeInterval"); } }
        public static string CategoryAttributeAppearance { get { return Keys.GetString("CategoryAttributeAppearance"); } }
        public static string CategoryAttributeOlap { get { return Keys.GetString("CategoryAttributeOlap"); } }
        /// <summary>
        /// CategoryAttributeOlap and CategoryAttributeOlapToolbar differ only by the Toolbar
        /// ending. Because the literals differ, so do the entries read.
        /// </summary>
        public static string CategoryAttributeOlapToolbar { get { return Keys.GetString("CategoryAttributeOlapToolbar"); } }
        public static string CategoryAttributeDocking { get { return Keys.GetString("CategoryAttributeDocking"); } }
        public static string CategoryAttributeDataSource { get { return Keys.GetString("CategoryAttributeDataSource"); } }
        public static string CategoryAttributeAxisView { get { return Keys.GetString("CategoryAttributeAxisView"); } }
        public static string CategoryAttributeStartColors { get { return Keys.GetString("CategoryAttributeStartColors"); } }
        public static string CategoryAttributeLayout { get { return Keys.GetString("CategoryAttributeLayout"); } }
        /// <summary>
        /// The digit in CategoryAttribute3D is part of the key literal, the same as for the
        /// numbered description keys.
        /// </summary>
        public static string CategoryAttribute3D { get { return Keys.GetString("CategoryAttribute3D"); } }
        public static string CategoryAttributeTickMarks { get { return Keys.GetString("CategoryAttributeTickMarks"); } }
        public static string CategoryAttributeData { get { return Keys.GetString("CategoryAttributeData"); } }
        public static string CategoryAttributeTitle { get { return Keys.GetString("CategoryAttributeTitle"); } }
        /// <summary>
        /// Several category keys come in singular and plural pairs: ToolTips here and ToolTip
        /// below, Labels and Label, Annotation and Annotations, Axes and Axis, SubAxes. Each of
        /// these is a distinct key. Replacing one property with its pair reads a different entry.
        /// </summary>
        public static string CategoryAttributeToolTips { get { return Keys.GetString("CategoryAttributeToolTips"); } }
        public static string CategoryAttributeLabels { get { return Keys.GetString("CategoryAttributeLabels"); } }
        public static string CategoryAttributeGridTickMarks { get { return Keys.GetString("CategoryAttributeGridTickMarks"); } }
        public static string CategoryAttributeLabelAppearance { get { return Keys.GetString("CategoryAttributeLabelAppearance"); } }
        public static string CategoryAttributeHeader { get { return Keys.GetString("CategoryAttributeHeader"); } }
        /// <summary>
        /// CategoryAttributeChartArea and CategoryAttributeChart below are separate keys, as are
        /// CategoryAttributeMap and CategoryAttributeMapArea further down.
        /// </summary>
        public static string CategoryAttributeChartArea { get { return Keys.GetString("CategoryAttributeChartArea"); } }
        public static string CategoryAttributeAxes { get { return Keys.GetString("CategoryAttributeAxes"); } }
        public static string CategoryAttributeFinancialMarkers { get { return Keys.GetString("CategoryAttributeFinancialMarkers"); } }
        public static string CategoryAttributeImage { get { return Keys.GetString("CategoryAttributeImage"); } }
        public static string CategoryAttributeEmptyPoints { get { return Keys.GetString("CategoryAttributeEmptyPoints"); } }
        public static string CategoryAttributeCommand { get { return Keys.GetString("CategoryAttributeCommand"); } }
        public static string CategoryAttributeAlignment { get { return Keys.GetString("CategoryAttributeAlignment"); } }
        public static string CategoryAttributeCallbacks { get { return Keys.GetString("CategoryAttributeCallbacks"); } }
        public static string CategoryAttributeAnnotation { get { return Keys.GetString("CategoryAttributeAnnotation"); } }
        public static string CategoryAttributeMarker { get { return Keys.GetString("CategoryAttributeMarker"); } }
        public static string CategoryAttributeChart { get { return Keys.GetString("CategoryAttributeChart"); } }
        public static string CategoryAttributeLocation { get { return Keys.GetString("CategoryAttributeLocation"); } }
        public static string CategoryAttributeToolTip { get { return Keys.GetString("CategoryAttributeToolTip"); } }
        public static string CategoryAttributeMap { get { return Keys.GetString("CategoryAttributeMap"); } }
        public static string CategoryAttributeMapArea { get { return Keys.GetString("CategoryAttributeMapArea"); } }
        public static string CategoryAttributeLabel { get { return Keys.GetString("CategoryAttributeLabel"); } }
        public static string CategoryAttributeShape { get { return Keys.GetString("CategoryAttributeShape"); } }
        public static string CategoryAttributeMisc { get { return Keys.GetString("CategoryAttributeMisc"); } }
        public static string CategoryAttributeSerializer { get { return Keys.GetString("CategoryAttributeSerializer"); } }
        public static string CategoryAttributeSubAxes { get { return Keys.GetString("CategoryAttributeSubAxes"); } }
        public static string CategoryAttributeSeriesItems { get { return Keys.GetString("CategoryAttributeSeriesItems"); } }
        public static string CategoryAttributeDataView { get { return Keys.GetString("CategoryAttributeDataView"); } }
        /// <summary>
        /// The literal keeps the lowercase t in Charttitle exactly as the property name does. It is
        /// a different key from CategoryAttributeTitle, and this getter passes only this spelling.
        /// </summary>
        public static string CategoryAttributeCharttitle { get { return Keys.GetString("CategoryAttributeCharttitle"); } }
        public static string CategoryAttributeLegend { get { return Keys.GetString("CategoryAttributeLegend"); } }
        public static string CategoryAttributeAnimation { get { return Keys.GetString("CategoryAttributeAnimation"); } }
        public static string CategoryAttributeAction { get { return Keys.GetString("CategoryAttributeAction"); } }
        public static string CategoryAttributeScale { get { return Keys.GetString("CategoryAttributeScale"); } }
        public static string CategoryAttributeAnnotations { get { return Keys.GetString("CategoryAttributeAnnotations"); } }
        /// <summary>
        /// CategoryAttributeAnchor and CategoryAttributeAnchorAxes at the end of this section are
        /// separate keys, read in the same uncached way as the rest.
        /// </summary>
        public static string CategoryAttributeAnchor { get { return Keys.GetString("CategoryAttributeAnchor"); } }
        public static string CategoryAttributeBehavior { get { return Keys.GetString("CategoryAttributeBehavior"); } }
        public static string CategoryAttributeCursor { get { return Keys.GetString("CategoryAttributeCursor"); } }
        public static string CategoryAttributeAnchorAxes { get { return Keys.GetString("CategoryAttributeAnchorAxes"); } }
        /// <summary>
        /// This getter stands alone between the category keys and the error members. Its key has
        /// neither the DescriptionAttribute nor the CategoryAttribute prefix.
        /// </summary>
        public static string AccessibilityChartControlName { get { return Keys.GetString("AccessibilityChartControlName"); } }
        /// <summary>
        /// This is a property with no parameters, unlike the exception members that follow. The key
        /// alone goes to Keys.GetString and the text comes back as looked up, with no caller values
        /// passed along.
        /// </summary>
        public static string FormatErrorString { get { return Keys.GetString("FormatErrorString"); } }
        /// <summary>
        /// From here to the end, the exception-message members are methods because they need values
        /// from the caller. Each passes its key first and then its arguments to Keys.GetString in
        /// parameter order, and returns the result. Arguments are forwarded as given, so a null or
        /// empty value reaches Keys.GetString unchanged, and how it is handled then depends on that
        /// method.
        /// </summary>
        public static string ExceptionImageLoaderUnsupportedType(string typeName) { return Keys.GetString("ExceptionImageLoaderUnsupportedType", typeName); }
        /// <summary>
        /// The URL and location variants on this line and the next have separate keys and
        /// separately named parameters. Each forwards its single string after its own key.
        /// </summary>
        public static string ExceptionImageLoaderIncorrectImageUrl(string url) { return Keys.GetString("ExceptionImageLoaderIncorrectImageUrl", url); }
        public static string ExceptionImageLoaderIncorrectImageLocation(string location) { return Keys.GetString("ExceptionImageLoaderIncorrectImageLocation", location); }
        /// <summary>
        /// The three annotation-name methods, NameIsNotUnique, NameAlreadyExistsInCollection and
        /// NameNotFound, each forward the same name argument under a different key. The caller
        /// chooses the message by choosing the method.
        /// </summary>
        public static string ExceptionAnnotationNameIsNotUnique(string name) { return Keys.GetString("ExceptionAnnotationNameIsNotUnique", name); }
        public static string ExceptionAnnotationNameAlreadyExistsInCollection(string name) { return Keys.GetString("ExceptionAnnotationNameAlreadyExistsInCollection", name); }
        public static string ExceptionAnnotationNameNotFound(string name) { return Keys.GetString("ExceptionAnnotationNameNotFound", name); }
        /// <summary>
        /// TitleNameIsNotUnique and TitleNameAddedIsNotUnique below are different keys, even though
        /// both take only the name. Picking the wrong one gives the wrong entry with the same
        /// inserted value.
        /// </summary>
        public static string ExceptionTitleNameIsNotUnique(string name) { return Keys.GetString("ExceptionTitleNameIsNotUnique", name); }
        public static string ExceptionTitleNameAddedIsNotUnique(string name) { return Keys.GetString("ExceptionTitleNameAddedIsNotUnique", name); }
        public static string ExceptionTitleNameNotFound(string name) { return Keys.GetString("ExceptionTitleNameNotFound", name); }
        public static string ExceptionDataSeriesNameNotFound(string name) { return Keys.GetString("ExceptionDataSeriesNameNotFound", name); }
        /// <summary>
        /// The parameter is a string, so a caller holding a type or enum value converts it to text
        /// before calling. The method forwards that text after the key.
        /// </summary>
        public static string ExceptionDataSeriesPointTypeUnsupported(string type) { return Keys.GetString("ExceptionDataSeriesPointTypeUnsupported", type); }
        /// <summary>
        /// This call passes two values in a fixed order, yValueIndex first and then seriesName. The
        /// index is taken as a string, so a numeric index such as 2 is passed as "2". Swapping the
        /// arguments at a call site changes which value goes where without any error, since both
        /// are strings.
        /// </summary>
        public static string ExceptionDataSeriesYValueIndexNotExists(string yValueIndex, string seriesName) { return Keys.GetString("ExceptionDataSeriesYValueIndexNotExists", yValueIndex, seriesName); }
        public static string ExceptionDataSeriesKeywordFormatInvalid(string format) { return Keys.GetString("ExceptionDataSeriesKeywordFormatInvalid", format); }
        /// <summary>
        /// As above, two strings go after the key in parameter order: chartArea, then seriesName.
        /// Both are strings, so reversed arguments still compile and reach Keys.GetString in the
        /// wrong positions.
        /// </summary>
        public static string ExceptionDataSeriesChartAreaInvalid(string chartArea, string seriesName) { return Keys.GetString("ExceptionDataSeriesChartAreaInvalid", chartArea, seriesName); }
        /// <summary>
        /// The series-name pair mirrors the title pair: separate keys for IsNotUnique and
        /// AddedIsNotUnique, each forwarding only the name.
        /// </summary>
        public static string ExceptionSeriesNameIsNotUnique(string name) { return Keys.GetString("ExceptionSeriesNameIsNotUnique", name); }
        public static string ExceptionSeriesNameAddedIsNotUnique(string name) { return Keys.GetString("ExceptionSeriesNameAddedIsNotUnique", name); }
        /// <summary>
        /// The object name is forwarded unchanged after the key. This method does no check on it.
        /// </summary>
        public static string ExceptionEditorChartTypeRegistryServiceInObjectInaccessible(string objectName) { return Keys.GetString("ExceptionEditorChartTypeRegistryServiceInObjectInaccessible", objectName); }
        public static string ExceptionLegendDesignerMarginObjectInvalid(string @string) { return Keys.GetString("ExceptionLegendDesignerMarginObjectInvalid", @string); }
        /// <summary>
        /// The three chart-area methods, AddedIsNotUnique, InsertedIsNotUnique and
        /// AlreadyExistsInCollection, each take the area name and differ only in key. Each forwards
        /// the name after its key and returns the looked-up result, the same as every other method
        /// in this class.
        /// </summary>
        public static string ExceptionChartAreaAddedIsNotUnique(string name) { return Keys.GetString("ExceptionChartAreaAddedIsNotUnique", name); }
        public static string ExceptionChartAreaInsertedIsNotUnique(string name) { return Keys.GetString("ExceptionChartAreaInsertedIsNotUnique", name); }
        public static string ExceptionChartAreaAlreadyExistsInCollection(string name) { return Keys.GetString("ExceptionChartAreaAlreadyExistsInCollection", name); }
    }
}
