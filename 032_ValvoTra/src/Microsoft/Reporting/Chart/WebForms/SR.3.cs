/*
 * Exposes a set of read-only static string properties on SR, each of which forwards one fixed key
 * to Keys.GetString and returns that call's result unchanged. Control goes straight from the
 * caller's property read to a single GetString call, and the value comes straight back. There is
 * no field, lock or cache in this code, so the properties share no state and can be read in any
 * order. In every property here the key literal spells the property's own name exactly. A null
 * result or an exception from GetString reaches the caller as it is, because nothing here checks,
 * catches or replaces it.
 */
using System.Resources;
using System.Security;

namespace Microsoft.Reporting.Chart.WebForms
{
    internal partial class SR
    {
        #region Static members
        /// <summary>
        /// Every getter below has this shape. For example, reading
        /// SR.DescriptionAttributeScrollBarEventArgs_Handled makes one call,
        /// Keys.GetString("DescriptionAttributeScrollBarEventArgs_Handled"), and returns whatever
        /// that call gives. The string literal decides the lookup, not the property name. Renaming
        /// only the property keeps the same key. Editing the literal requests a different entry and
        /// breaks the name-equals-key pattern that the rest of this class keeps.
        /// </summary>
        public static string DescriptionAttributeScrollBarEventArgs_Handled { get { return Keys.GetString("DescriptionAttributeScrollBarEventArgs_Handled"); } }
        public static string DescriptionAttributeAxisLabel { get { return Keys.GetString("DescriptionAttributeAxisLabel"); } }
        public static string DescriptionAttributeAnnotationGroup_AllowPathEditing { get { return Keys.GetString("DescriptionAttributeAnnotationGroup_AllowPathEditing"); } }
        /// <summary>
        /// A trailing digit is part of the key. "DescriptionAttributeAllowPathEditing3" is a
        /// separate string from "DescriptionAttributeAnnotationGroup_AllowPathEditing" on the line
        /// above, so each property fetches its own entry. Changing the text returned for one does
        /// not change the other.
        /// </summary>
        public static string DescriptionAttributeAllowPathEditing3 { get { return Keys.GetString("DescriptionAttributeAllowPathEditing3"); } }
        public static string DescriptionAttributeChart_CustomAnimation { get { return Keys.GetString("DescriptionAttributeChart_CustomAnimation"); } }
        /// <summary>
        /// The four OnPaint properties on this and the next three lines pass four different keys.
        /// Each is looked up on its own, and the same word in their names links them only by
        /// spelling.
        /// </summary>
        public static string DescriptionAttributeOnPaint { get { return Keys.GetString("DescriptionAttributeOnPaint"); } }
        public static string DescriptionAttributeCoolBar_OnPaint { get { return Keys.GetString("DescriptionAttributeCoolBar_OnPaint"); } }
        public static string DescriptionAttributeChart_OnPaint { get { return Keys.GetString("DescriptionAttributeChart_OnPaint"); } }
        public static string DescriptionAttributeCoolBarGripper_OnPaint { get { return Keys.GetString("DescriptionAttributeCoolBarGripper_OnPaint"); } }
        public static string DescriptionAttributeFinancialMarker_FirstYIndex { get { return Keys.GetString("DescriptionAttributeFinancialMarker_FirstYIndex"); } }
        /// <summary>
        /// The X and Y anchor offset properties come as a prefixed key and a numbered key for each
        /// axis, four lookups in all. The X and Y keys differ only in that one letter, so a typo
        /// there would silently request the other axis's entry.
        /// </summary>
        public static string DescriptionAttributeCalloutAnnotation_AnchorOffsetX { get { return Keys.GetString("DescriptionAttributeCalloutAnnotation_AnchorOffsetX"); } }
        public static string DescriptionAttributeAnchorOffsetX3 { get { return Keys.GetString("DescriptionAttributeAnchorOffsetX3"); } }
        public static string DescriptionAttributeCalloutAnnotation_AnchorOffsetY { get { return Keys.GetString("DescriptionAttributeCalloutAnnotation_AnchorOffsetY"); } }
        public static string DescriptionAttributeAnchorOffsetY3 { get { return Keys.GetString("DescriptionAttributeAnchorOffsetY3"); } }
        public static string DescriptionAttributeChartEvent_CursorPositionChanging { get { return Keys.GetString("DescriptionAttributeChartEvent_CursorPositionChanging"); } }
        public static string DescriptionAttributeScrollBarEventArgs_ButtonType { get { return Keys.GetString("DescriptionAttributeScrollBarEventArgs_ButtonType"); } }
        public static string DescriptionAttributeCoolBarButton_RecalcSize { get { return Keys.GetString("DescriptionAttributeCoolBarButton_RecalcSize"); } }
        /// <summary>
        /// This property and the four around it whose names contain RecalcSize each pass a distinct
        /// literal: three with numeric suffixes and two with a type-like prefix. Nothing groups
        /// them at run time, so every key must exist wherever GetString looks for it.
        /// </summary>
        public static string DescriptionAttributeRecalcSize3 { get { return Keys.GetString("DescriptionAttributeRecalcSize3"); } }
        public static string DescriptionAttributeRecalcSize4 { get { return Keys.GetString("DescriptionAttributeRecalcSize4"); } }
        public static string DescriptionAttributeRecalcSize5 { get { return Keys.GetString("DescriptionAttributeRecalcSize5"); } }
        public static string DescriptionAttributeCoolBarDock_RecalcSize { get { return Keys.GetString("DescriptionAttributeCoolBarDock_RecalcSize"); } }
        public static string DescriptionAttributeCoolBar_RecalcSize { get { return Keys.GetString("DescriptionAttributeCoolBar_RecalcSize"); } }
        public static string DescriptionAttributeLabelsAutoFitStyle { get { return Keys.GetString("DescriptionAttributeLabelsAutoFitStyle"); } }
        public static string DescriptionAttributeCoolMenuItemInfo_ImagePadRectangle { get { return Keys.GetString("DescriptionAttributeCoolMenuItemInfo_ImagePadRectangle"); } }
        public static string DescriptionAttributeCoolBarButton_ClickStyle { get { return Keys.GetString("DescriptionAttributeCoolBarButton_ClickStyle"); } }
        public static string DescriptionAttributeCoolBarButtonControl_ShowImage { get { return Keys.GetString("DescriptionAttributeCoolBarButtonControl_ShowImage"); } }
        public static string DescriptionAttributeCoolMenuItem_ShowImage { get { return Keys.GetString("DescriptionAttributeCoolMenuItem_ShowImage"); } }
        public static string DescriptionAttributeLabelStyle { get { return Keys.GetString("DescriptionAttributeLabelStyle"); } }
        /// <summary>
        /// The six IntervalOffsetType properties from here to the AxisScaleSegment one form a mix
        /// of prefixed and numbered keys. Each getter hands its exact literal to GetString, so a
        /// caller that reads the wrong one gets that other key's text with no error from this
        /// class.
        /// </summary>
        public static string DescriptionAttributeStripLine_IntervalOffsetType { get { return Keys.GetString("DescriptionAttributeStripLine_IntervalOffsetType"); } }
        public static string DescriptionAttributeLabel_IntervalOffsetType { get { return Keys.GetString("DescriptionAttributeLabel_IntervalOffsetType"); } }
        public static string DescriptionAttributeIntervalOffsetType4 { get { return Keys.GetString("DescriptionAttributeIntervalOffsetType4"); } }
        public static string DescriptionAttributeCursor_IntervalOffsetType { get { return Keys.GetString("DescriptionAttributeCursor_IntervalOffsetType"); } }
        public static string DescriptionAttributeIntervalOffsetType6 { get { return Keys.GetString("DescriptionAttributeIntervalOffsetType6"); } }
        public static string DescriptionAttributeAxisScaleSegment_IntervalOffsetType { get { return Keys.GetString("DescriptionAttributeAxisScaleSegment_IntervalOffsetType"); } }
        public static string DescriptionAttributeReverse { get { return Keys.GetString("DescriptionAttributeReverse"); } }
        /// <summary>
        /// No getter stores its result. Two reads of the same property are two GetString calls. A
        /// caller that keeps the returned string keeps the text from the moment of its read, not a
        /// live value.
        /// </summary>
        public static string DescriptionAttributeSeries_Points { get { return Keys.GetString("DescriptionAttributeSeries_Points"); } }
        public static string DescriptionAttributeBorderSkinAttributes_SkinStyle { get { return Keys.GetString("DescriptionAttributeBorderSkinAttributes_SkinStyle"); } }
        public static string DescriptionAttributeColorBuilder_ColorBuilder { get { return Keys.GetString("DescriptionAttributeColorBuilder_ColorBuilder"); } }
        public static string DescriptionAttributeChartUI_Commands { get { return Keys.GetString("DescriptionAttributeChartUI_Commands"); } }
        public static string DescriptionAttributeSelectionManagerExtended_IgnoreTransparentObjects { get { return Keys.GetString("DescriptionAttributeSelectionManagerExtended_IgnoreTransparentObjects"); } }
        public static string DescriptionAttributeChartArea3DStyle_Clustered { get { return Keys.GetString("DescriptionAttributeChartArea3DStyle_Clustered"); } }
        public static string DescriptionAttributeCoolBarComboBoxEvent_SelectedIndexChanged { get { return Keys.GetString("DescriptionAttributeCoolBarComboBoxEvent_SelectedIndexChanged"); } }
        public static string DescriptionAttributeChartMirror_EnableToolbar { get { return Keys.GetString("DescriptionAttributeChartMirror_EnableToolbar"); } }
        public static string DescriptionAttributeAnchorDataPointName { get { return Keys.GetString("DescriptionAttributeAnchorDataPointName"); } }
        public static string DescriptionAttributeChart_WinControlUrl { get { return Keys.GetString("DescriptionAttributeChart_WinControlUrl"); } }
        public static string DescriptionAttributeChartEvent_AnnotationPositionChanged { get { return Keys.GetString("DescriptionAttributeChartEvent_AnnotationPositionChanged"); } }
        public static string DescriptionAttributeAnnotationPathPoint_PointType { get { return Keys.GetString("DescriptionAttributeAnnotationPathPoint_PointType"); } }
        public static string DescriptionAttributeChartArea3DStyle_PointGapDepth { get { return Keys.GetString("DescriptionAttributeChartArea3DStyle_PointGapDepth"); } }
        public static string DescriptionAttributeLegend_Reversed { get { return Keys.GetString("DescriptionAttributeLegend_Reversed"); } }
        public static string DescriptionAttributeCoolMenuOrganizer_MenuItemBackgroundColor { get { return Keys.GetString("DescriptionAttributeCoolMenuOrganizer_MenuItemBackgroundColor"); } }
        public static string DescriptionAttributeCoolBarButton_OnDropDown { get { return Keys.GetString("DescriptionAttributeCoolBarButton_OnDropDown"); } }
        /// <summary>
        /// This property and the next two request three annotation-type keys. One of them has a
        /// plain numeric suffix, and it is looked up exactly as written, with the 4 included.
        /// </summary>
        public static string DescriptionAttributeAnnotation_AnnotationType { get { return Keys.GetString("DescriptionAttributeAnnotation_AnnotationType"); } }
        public static string DescriptionAttributeTextAnnotation_AnnotationType { get { return Keys.GetString("DescriptionAttributeTextAnnotation_AnnotationType"); } }
        public static string DescriptionAttributeAnnotationType4 { get { return Keys.GetString("DescriptionAttributeAnnotationType4"); } }
        public static string DescriptionAttributeLegendItem_MarkerImageTransparentColor { get { return Keys.GetString("DescriptionAttributeLegendItem_MarkerImageTransparentColor"); } }
        public static string DescriptionAttributeMarkerImageTransparentColor3 { get { return Keys.GetString("DescriptionAttributeMarkerImageTransparentColor3"); } }
        public static string DescriptionAttributeBorderSkinAttributes_FrameBorderStyle { get { return Keys.GetString("DescriptionAttributeBorderSkinAttributes_FrameBorderStyle"); } }
        public static string DescriptionAttributeLegend_HeaderSeparatorColor { get { return Keys.GetString("DescriptionAttributeLegend_HeaderSeparatorColor"); } }
        public static string DescriptionAttributeChartEvent_AnnotationSelectionChanged { get { return Keys.GetString("DescriptionAttributeChartEvent_AnnotationSelectionChanged"); } }
        /// <summary>
        /// The seven Font properties from here through FinancialMarker_Font each send a different
        /// literal. The bare DescriptionAttributeFont key is not used as a fallback for the
        /// prefixed ones here. A missing prefixed entry is handled however GetString handles it.
        /// </summary>
        public static string DescriptionAttributeFont { get { return Keys.GetString("DescriptionAttributeFont"); } }
        public static string DescriptionAttributeLegend_Font { get { return Keys.GetString("DescriptionAttributeLegend_Font"); } }
        public static string DescriptionAttributeLegendCellColumn_Font { get { return Keys.GetString("DescriptionAttributeLegendCellColumn_Font"); } }
        public static string DescriptionAttributeLabel_Font { get { return Keys.GetString("DescriptionAttributeLabel_Font"); } }
        public static string DescriptionAttributeTitle_Font { get { return Keys.GetString("DescriptionAttributeTitle_Font"); } }
        public static string DescriptionAttributeLegendCell_Font { get { return Keys.GetString("DescriptionAttributeLegendCell_Font"); } }
        public static string DescriptionAttributeFinancialMarker_Font { get { return Keys.GetString("DescriptionAttributeFinancialMarker_Font"); } }
        public static string DescriptionAttributeCoolBarRectangle_CoolBarRectangle { get { return Keys.GetString("DescriptionAttributeCoolBarRectangle_CoolBarRectangle"); } }
        public static string DescriptionAttributeCoolMenuItemInfo_IsSeparator { get { return Keys.GetString("DescriptionAttributeCoolMenuItemInfo_IsSeparator"); } }
        public static string DescriptionAttributeSeries_ValueMemberX { get { return Keys.GetString("DescriptionAttributeSeries_ValueMemberX"); } }
        public static string DescriptionAttributeCoolMenuItemInfo_Organizer { get { return Keys.GetString("DescriptionAttributeCoolMenuItemInfo_Organizer"); } }
        public static string DescriptionAttributeCoolMenuItemInfo_IsFromMainMenu { get { return Keys.GetString("DescriptionAttributeCoolMenuItemInfo_IsFromMainMenu"); } }
        public static string DescriptionAttributeArrows { get { return Keys.GetString("DescriptionAttributeArrows"); } }
        /// <summary>
        /// DescriptionAttributeType and DescriptionAttributeSeries_Type are two unrelated lookups
        /// despite the shared ending. Removing the Series_ part of the second literal would make
        /// both properties return the same entry.
        /// </summary>
        public static string DescriptionAttributeType { get { return Keys.GetString("DescriptionAttributeType"); } }
        public static string DescriptionAttributeSeries_Type { get { return Keys.GetString("DescriptionAttributeSeries_Type"); } }
        public static string DescriptionAttributeBorder3DAnnotation_Border3DAnnotation { get { return Keys.GetString("DescriptionAttributeBorder3DAnnotation_Border3DAnnotation"); } }
        public static string DescriptionAttributeChart_Images { get { return Keys.GetString("DescriptionAttributeChart_Images"); } }
        public static string DescriptionAttributeLegendToolTip { get { return Keys.GetString("DescriptionAttributeLegendToolTip"); } }
        /// <summary>
        /// The key is an ordinary string, so the compiler does not check it against any type or
        /// member whose name it contains. A misspelled literal builds without error and shows up
        /// only in what GetString returns at run time.
        /// </summary>
        public static string DescriptionAttributeIResultOutput_OutputResult { get { return Keys.GetString("DescriptionAttributeIResultOutput_OutputResult"); } }
        public static string DescriptionAttributeCustomLabel_CustomLabel { get { return Keys.GetString("DescriptionAttributeCustomLabel_CustomLabel"); } }
        public static string DescriptionAttributeChartEvent_AnnotationPlaced { get { return Keys.GetString("DescriptionAttributeChartEvent_AnnotationPlaced"); } }
        public static string DescriptionAttributeCoolMenuOrganizer_ReflectSystemColors { get { return Keys.GetString("DescriptionAttributeCoolMenuOrganizer_ReflectSystemColors"); } }
        public static string DescriptionAttributeCalloutBackColor { get { return Keys.GetString("DescriptionAttributeCalloutBackColor"); } }
        public static string DescriptionAttributeLabel_ShowEndLabels { get { return Keys.GetString("DescriptionAttributeLabel_ShowEndLabels"); } }
        public static string DescriptionAttributeLabelToolTip { get { return Keys.GetString("DescriptionAttributeLabelToolTip"); } }
        public static string DescriptionAttributeSeries_MarkerStep { get { return Keys.GetString("DescriptionAttributeSeries_MarkerStep"); } }
        public static string DescriptionAttributeTickMark_Style { get { return Keys.GetString("DescriptionAttributeTickMark_Style"); } }
        public static string DescriptionAttributeTitle_Style { get { return Keys.GetString("DescriptionAttributeTitle_Style"); } }
        /// <summary>
        /// This literal has an underscore directly after the DescriptionAttribute prefix, with no
        /// type name between them. It is passed exactly as written, so the underscore must stay for
        /// the key to match.
        /// </summary>
        public static string DescriptionAttribute_TextOrientation { get { return Keys.GetString("DescriptionAttribute_TextOrientation"); } }
        public static string DescriptionAttributeLegendItem_Style { get { return Keys.GetString("DescriptionAttributeLegendItem_Style"); } }
        public static string DescriptionAttributeChartArea3DStyle_YAngle { get { return Keys.GetString("DescriptionAttributeChartArea3DStyle_YAngle"); } }
        public static string DescriptionAttributeChart_ImageStorageMode { get { return Keys.GetString("DescriptionAttributeChart_ImageStorageMode"); } }
        public static string DescriptionAttributeBorderSkinAttributes_FrameBackImageAlign { get { return Keys.GetString("DescriptionAttributeBorderSkinAttributes_FrameBackImageAlign"); } }
        public static string DescriptionAttributeCoolBar_ShowGripper { get { return Keys.GetString("DescriptionAttributeCoolBar_ShowGripper"); } }
        /// <summary>
        /// The three SizeAlwaysRelative properties on this line and the next two pass a plain key,
        /// a numbered key and an AnnotationGroup-prefixed key. These are three separate requests to
        /// GetString.
        /// </summary>
        public static string DescriptionAttributeSizeAlwaysRelative { get { return Keys.GetString("DescriptionAttributeSizeAlwaysRelative"); } }
        public static string DescriptionAttributeSizeAlwaysRelative3 { get { return Keys.GetString("DescriptionAttributeSizeAlwaysRelative3"); } }
        public static string DescriptionAttributeAnnotationGroup_SizeAlwaysRelative { get { return Keys.GetString("DescriptionAttributeAnnotationGroup_SizeAlwaysRelative"); } }
        public static string DescriptionAttributeAnimationElement_DataPointElement { get { return Keys.GetString("DescriptionAttributeAnimationElement_DataPointElement"); } }
        public static string DescriptionAttributeToolBarAttributes_Placement { get { return Keys.GetString("DescriptionAttributeToolBarAttributes_Placement"); } }
        public static string DescriptionAttributeCoolMenuOrganizer_MainMenuTextColor { get { return Keys.GetString("DescriptionAttributeCoolMenuOrganizer_MainMenuTextColor"); } }
        public static string DescriptionAttributeCoolBarSlot_Bars { get { return Keys.GetString("DescriptionAttributeCoolBarSlot_Bars"); } }
        public static string DescriptionAttributeChart_BorderlineWidth { get { return Keys.GetString("DescriptionAttributeChart_BorderlineWidth"); } }
        /// <summary>
        /// Long keys get no special handling. The full literal, with its repeated type name, is the
        /// argument, and the whole string must match for the lookup to find its entry.
        /// </summary>
        public static string DescriptionAttributeItemPropertyChangedEventArgs_ItemPropertyChangedEventArgs { get { return Keys.GetString("DescriptionAttributeItemPropertyChangedEventArgs_ItemPropertyChangedEventArgs"); } }
        public static string DescriptionAttributeSeries_XValueIndexed { get { return Keys.GetString("DescriptionAttributeSeries_XValueIndexed"); } }
        public static string DescriptionAttributeEllipseAnnotation_EllipseAnnotation { get { return Keys.GetString("DescriptionAttributeEllipseAnnotation_EllipseAnnotation"); } }
        /// <summary>
        /// Like the other groups, the three AnchorAlignment properties share a base name but have
        /// distinct literals: one plain and two with the suffixes 3 and 4. Each is fetched on its
        /// own.
        /// </summary>
        public static string DescriptionAttributeAnchorAlignment { get { return Keys.GetString("DescriptionAttributeAnchorAlignment"); } }
        public static string DescriptionAttributeAnchorAlignment3 { get { return Keys.GetString("DescriptionAttributeAnchorAlignment3"); } }
        public static string DescriptionAttributeAnchorAlignment4 { get { return Keys.GetString("DescriptionAttributeAnchorAlignment4"); } }
        /// <summary>
        /// Width, ElementPosition_Width and Width4 request three different keys. Editing the text
        /// behind one of them leaves the other two properties unchanged.
        /// </summary>
        public static string DescriptionAttributeWidth { get { return Keys.GetString("DescriptionAttributeWidth"); } }
        public static string DescriptionAttributeElementPosition_Width { get { return Keys.GetString("DescriptionAttributeElementPosition_Width"); } }
        public static string DescriptionAttributeWidth4 { get { return Keys.GetString("DescriptionAttributeWidth4"); } }
        public static string DescriptionAttributeAxisXName { get { return Keys.GetString("DescriptionAttributeAxisXName"); } }
        public static string DescriptionAttributeEmptyX { get { return Keys.GetString("DescriptionAttributeEmptyX"); } }
        public static string DescriptionAttributeCommand_ToggleStyle { get { return Keys.GetString("DescriptionAttributeCommand_ToggleStyle"); } }
        public static string DescriptionAttributeMovingAnimation_StartPositionX { get { return Keys.GetString("DescriptionAttributeMovingAnimation_StartPositionX"); } }
        public static string DescriptionAttributeChartArea3DStyle_XAngle { get { return Keys.GetString("DescriptionAttributeChartArea3DStyle_XAngle"); } }
        public static string DescriptionAttributeCoolMenuItemEvent_ItemPropertyChanged { get { return Keys.GetString("DescriptionAttributeCoolMenuItemEvent_ItemPropertyChanged"); } }
        public static string DescriptionAttributeCommand_PopupStyle { get { return Keys.GetString("DescriptionAttributeCommand_PopupStyle"); } }
        /// <summary>
        /// This is the longest literal in the class, and it is handled the same as the short ones:
        /// a single GetString call with the exact string and the result returned as is.
        /// </summary>
        public static string DescriptionAttributeOrganizerPropertyChangedEventHandler_OrganizerPropertyChangedEventHandler { get { return Keys.GetString("DescriptionAttributeOrganizerPropertyChangedEventHandler_OrganizerPropertyChangedEventHandler"); } }
        public static string DescriptionAttributeLegendCollection_LegendCollection { get { return Keys.GetString("DescriptionAttributeLegendCollection_LegendCollection"); } }
        public static string DescriptionAttributeAxisYName { get { return Keys.GetString("DescriptionAttributeAxisYName"); } }
        public static string DescriptionAttributeAxisScaleSegment_Spacing { get { return Keys.GetString("DescriptionAttributeAxisScaleSegment_Spacing"); } }
        public static string DescriptionAttributeAxisScaleBreakStyle_Spacing { get { return Keys.GetString("DescriptionAttributeAxisScaleBreakStyle_Spacing"); } }
        public static string DescriptionAttributeSelected { get { return Keys.GetString("DescriptionAttributeSelected"); } }
        public static string DescriptionAttributeAnnotationGroup_Selected { get { return Keys.GetString("DescriptionAttributeAnnotationGroup_Selected"); } }
        public static string DescriptionAttributeLabelBorderWidth { get { return Keys.GetString("DescriptionAttributeLabelBorderWidth"); } }
        public static string DescriptionAttributeVerticalLineAnnotation_VerticalLineAnnotation { get { return Keys.GetString("DescriptionAttributeVerticalLineAnnotation_VerticalLineAnnotation"); } }
        public static string DescriptionAttributeLabelsAutoFitMaxFontSize { get { return Keys.GetString("DescriptionAttributeLabelsAutoFitMaxFontSize"); } }
        public static string DescriptionAttributeFreeDrawPlacement { get { return Keys.GetString("DescriptionAttributeFreeDrawPlacement"); } }
        public static string DescriptionAttributeStripLinesCollection_StripLinesCollection { get { return Keys.GetString("DescriptionAttributeStripLinesCollection_StripLinesCollection"); } }
        public static string DescriptionAttributeAxisDataView_IsZoomed { get { return Keys.GetString("DescriptionAttributeAxisDataView_IsZoomed"); } }
        public static string DescriptionAttributeSeries_ChartType { get { return Keys.GetString("DescriptionAttributeSeries_ChartType"); } }
        public static string DescriptionAttributeChartArea3DStyle_Perspective { get { return Keys.GetString("DescriptionAttributeChartArea3DStyle_Perspective"); } }
        public static string DescriptionAttributeChart_RenderAsControl { get { return Keys.GetString("DescriptionAttributeChart_RenderAsControl"); } }
        /// <summary>
        /// The getter body is identical to its neighbours. Only the literal differs, so reading
        /// this property has no effect other than the one GetString call.
        /// </summary>
        public static string DescriptionAttributeChart_UnusedColor { get { return Keys.GetString("DescriptionAttributeChart_UnusedColor"); } }
        public static string DescriptionAttributeChart_OnCustomize { get { return Keys.GetString("DescriptionAttributeChart_OnCustomize"); } }
        public static string DescriptionAttributeCoolBarDock_OnResize { get { return Keys.GetString("DescriptionAttributeCoolBarDock_OnResize"); } }
        public static string DescriptionAttributeCoolBarSlot_OnResize { get { return Keys.GetString("DescriptionAttributeCoolBarSlot_OnResize"); } }
        public static string DescriptionAttributeCoolBarButton_RaiseClickEvent { get { return Keys.GetString("DescriptionAttributeCoolBarButton_RaiseClickEvent"); } }
        public static string DescriptionAttributeIResultOutput_Unindent { get { return Keys.GetString("DescriptionAttributeIResultOutput_Unindent"); } }
        public static string DescriptionAttributeLabel { get { return Keys.GetString("DescriptionAttributeLabel"); } }
        public static string DescriptionAttributeLabel_Label { get { return Keys.GetString("DescriptionAttributeLabel_Label"); } }
        /// <summary>
        /// The four TextStyle properties from here through TextStyle5 pass one
        /// ImageAnnotation-prefixed key and three numbered keys. Calling one never triggers a
        /// lookup of the others.
        /// </summary>
        public static string DescriptionAttributeImageAnnotation_TextStyle { get { return Keys.GetString("DescriptionAttributeImageAnnotation_TextStyle"); } }
        public static string DescriptionAttributeTextStyle3 { get { return Keys.GetString("DescriptionAttributeTextStyle3"); } }
        public static string DescriptionAttributeTextStyle4 { get { return Keys.GetString("DescriptionAttributeTextStyle4"); } }
        public static string DescriptionAttributeTextStyle5 { get { return Keys.GetString("DescriptionAttributeTextStyle5"); } }
        /// <summary>
        /// StartCap comes as two keys: one prefixed with PolygonAnnotation and one numbered 3. Both
        /// are fetched independently.
        /// </summary>
        public static string DescriptionAttributePolygonAnnotation_StartCap { get { return Keys.GetString("DescriptionAttributePolygonAnnotation_StartCap"); } }
        public static string DescriptionAttributeStartCap3 { get { return Keys.GetString("DescriptionAttributeStartCap3"); } }
        /// <summary>
        /// The three FontColor properties on this line and the next two are a plain key and two
        /// type-prefixed keys. This class does nothing to keep their texts consistent with each
        /// other.
        /// </summary>
        public static string DescriptionAttributeFontColor { get { return Keys.GetString("DescriptionAttributeFontColor"); } }
        public static string DescriptionAttributeLabel_FontColor { get { return Keys.GetString("DescriptionAttributeLabel_FontColor"); } }
        public static string DescriptionAttributeLegend_FontColor { get { return Keys.GetString("DescriptionAttributeLegend_FontColor"); } }
        public static string DescriptionAttributeCoolBarComboBoxControl_ComboBox { get { return Keys.GetString("DescriptionAttributeCoolBarComboBoxControl_ComboBox"); } }
        public static string DescriptionAttributeCalloutLineWidth { get { return Keys.GetString("DescriptionAttributeCalloutLineWidth"); } }
        public static string DescriptionAttributeLabel_OffsetLabels { get { return Keys.GetString("DescriptionAttributeLabel_OffsetLabels"); } }
        public static string DescriptionAttributeMargin { get { return Keys.GetString("DescriptionAttributeMargin"); } }
        /// <summary>
        /// The seven Add properties from here through CoolBarItemCollection_Add each pass their own
        /// literal, and among them only DescriptionAttributeAdd6 has a numeric suffix. Every one
        /// needs its exact key to resolve through GetString.
        /// </summary>
        public static string DescriptionAttributeCoolBarDockDictionary_Add { get { return Keys.GetString("DescriptionAttributeCoolBarDockDictionary_Add"); } }
        public static string DescriptionAttributeCoolBarCollection_Add { get { return Keys.GetString("DescriptionAttributeCoolBarCollection_Add"); } }
        public static string DescriptionAttributeCoolBarRectangleCollection_Add { get { return Keys.GetString("DescriptionAttributeCoolBarRectangleCollection_Add"); } }
        public static string DescriptionAttributeCoolBarItemDictionary_Add { get { return Keys.GetString("DescriptionAttributeCoolBarItemDictionary_Add"); } }
        public static string DescriptionAttributeAdd6 { get { return Keys.GetString("DescriptionAttributeAdd6"); } }
        public static string DescriptionAttributeCoolBarSlotCollection_Add { get { return Keys.GetString("DescriptionAttributeCoolBarSlotCollection_Add"); } }
        public static string DescriptionAttributeCoolBarItemCollection_Add { get { return Keys.GetString("DescriptionAttributeCoolBarItemCollection_Add"); } }
        /// <summary>
        /// A key built from a method-like name is still just a string here. Reading this property
        /// calls only GetString and has no other effect.
        /// </summary>
        public static string DescriptionAttributeCoolMenuItemInfo_Revert { get { return Keys.GetString("DescriptionAttributeCoolMenuItemInfo_Revert"); } }
        public static string DescriptionAttributeAnnotationPositionChangingEventArgs_AnnotationPositionChangingEventArgs { get { return Keys.GetString("DescriptionAttributeAnnotationPositionChangingEventArgs_AnnotationPositionChangingEventArgs"); } }
        public static string DescriptionAttributeCoolBar_DesiredLocation { get { return Keys.GetString("DescriptionAttributeCoolBar_DesiredLocation"); } }
        public static string DescriptionAttributeCursorEventArgs_NewSelectionStart { get { return Keys.GetString("DescriptionAttributeCursorEventArgs_NewSelectionStart"); } }
        public static string DescriptionAttributeSeries_XSubAxisName { get { return Keys.GetString("DescriptionAttributeSeries_XSubAxisName"); } }
        public static string DescriptionAttributeHideOverlapped { get { return Keys.GetString("DescriptionAttributeHideOverlapped"); } }
        public static string DescriptionAttributeCoolMenuOrganizer_DrawSeparator { get { return Keys.GetString("DescriptionAttributeCoolMenuOrganizer_DrawSeparator"); } }
        public static string DescriptionAttributeLegendCellColumn_MaximumWidth { get { return Keys.GetString("DescriptionAttributeLegendCellColumn_MaximumWidth"); } }
        public static string DescriptionAttributeChartToolBar_ChartId { get { return Keys.GetString("DescriptionAttributeChartToolBar_ChartId"); } }
        public static string DescriptionAttributeCoolMenuOrganizer_DrawRadioCheckBox { get { return Keys.GetString("DescriptionAttributeCoolMenuOrganizer_DrawRadioCheckBox"); } }
        /// <summary>
        /// This key contains a ShouldSerialize name, but the property is read like any other. It
        /// returns whatever text GetString gives for that literal and has no effect on
        /// serialization here.
        /// </summary>
        public static string DescriptionAttributeCommandUIItem_ShouldSerializeCommandName { get { return Keys.GetString("DescriptionAttributeCommandUIItem_ShouldSerializeCommandName"); } }
        public static string DescriptionAttributeLegend_InsideChartArea { get { return Keys.GetString("DescriptionAttributeLegend_InsideChartArea"); } }
        /// <summary>
        /// BackImageTransparentColor comes as five keys: one plain, three type-prefixed and one
        /// numbered 6. These are five independent lookups, and a caller must choose the property
        /// whose key matches the entry it wants.
        /// </summary>
        public static string DescriptionAttributeBackImageTransparentColor { get { return Keys.GetString("DescriptionAttributeBackImageTransparentColor"); } }
        public static string DescriptionAttributeLegend_BackImageTransparentColor { get { return Keys.GetString("DescriptionAttributeLegend_BackImageTransparentColor"); } }
        public static string DescriptionAttributeLegendItem_BackImageTransparentColor { get { return Keys.GetString("DescriptionAttributeLegendItem_BackImageTransparentColor"); } }
        public static string DescriptionAttributeTitle_BackImageTransparentColor { get { return Keys.GetString("DescriptionAttributeTitle_BackImageTransparentColor"); } }
        public static string DescriptionAttributeBackImageTransparentColor6 { get { return Keys.GetString("DescriptionAttributeBackImageTransparentColor6"); } }
        /// <summary>
        /// Like every member here, this property has only a getter and cannot be assigned. Changing
        /// the text it returns means changing what GetString yields for this key, not changing this
        /// class.
        /// </summary>
        public static string DescriptionAttributeLegend_EquallySpacedItems { get { return Keys.GetString("DescriptionAttributeLegend_EquallySpacedItems"); } }
        #endregion
    }
}
