/*
 * Exposes a set of text entries as static, read-only string properties of the internal partial
 * class SR. Each getter passes a string literal equal to its own property name to
 * SR.Keys.GetString and returns that call's result unchanged. Nothing is stored in this part of
 * the class, so every read repeats the lookup rather than returning a saved copy. The properties
 * fall into three prefix groups: LabelText, AnimationTreeNode and DescriptionAttribute. No
 * property depends on another or on call order, so any of them can be read at any time.
 */
using System.Resources;

namespace Microsoft.Reporting.Chart.WebForms
{
	internal partial class SR
	{
		/// <summary>
		/// Every property below has this same shape: the property name and the key literal are two
		/// separate copies of one identifier. The literal is an ordinary string, not nameof, so
		/// renaming the property with a refactoring tool leaves the requested key unchanged.
		/// Editing only the literal changes which key is requested while callers keep the same
		/// property name. The two must be changed together, spelling included, as with "Seriff"
		/// here.
		/// </summary>
		public static string LabelTextSansSeriff
		{
			// Only a getter is declared, so callers cannot assign these properties. Because they
			// are static, code reads them as SR.LabelTextSansSeriff without creating an instance.
			get
			{
				// There is no null check, default text or fallback here. Whatever GetString
				// returns for this key, including null if it returns null, goes straight to the
				// caller.
				return SR.Keys.GetString("LabelTextSansSeriff");
			}
		}

		public static string LabelTextShowLabelsColon
		{
			get
			{
				// No try/catch surrounds any of these lookups. If SR.Keys.GetString throws for a
				// key, the exception leaves the property getter and reaches whoever read the
				// property.
				return SR.Keys.GetString("LabelTextShowLabelsColon");
			}
		}

		public static string LabelTextShowLegendColon
		{
			get
			{
				// The getters read and write no fields of their own. Concurrent reads of these
				// properties share no state in this part of the class; any shared state lies only
				// in what SR.Keys.GetString itself uses.
				return SR.Keys.GetString("LabelTextShowLegendColon");
			}
		}

		public static string LabelTextSideMargin
		{
			get
			{
				return SR.Keys.GetString("LabelTextSideMargin");
			}
		}

		public static string LabelTextSizeAsNumberOfStandardDeviationsColon
		{
			get
			{
				// Lookups go by exact string. This key, LabelTextSizeAsPercentOfMovingAverageColon
				// and LabelTextStandardDeviationsColon are three unrelated entries despite their
				// similar names. Picking the wrong one compiles without complaint but requests
				// different text.
				return SR.Keys.GetString("LabelTextSizeAsNumberOfStandardDeviationsColon");
			}
		}

		public static string LabelTextSizeAsPercentOfMovingAverageColon
		{
			get
			{
				return SR.Keys.GetString("LabelTextSizeAsPercentOfMovingAverageColon");
			}
		}

		public static string LabelTextSmartLabelsColon
		{
			get
			{
				return SR.Keys.GetString("LabelTextSmartLabelsColon");
			}
		}

		public static string LabelTextStandardDeviationsColon
		{
			get
			{
				return SR.Keys.GetString("LabelTextStandardDeviationsColon");
			}
		}

		public static string LabelTextStandardErrorsColon
		{
			get
			{
				// The Colon suffix is part of the key literal. Removing it from a property name,
				// or from the literal alone, makes a request for a different key.
				return SR.Keys.GetString("LabelTextStandardErrorsColon");
			}
		}

		public static string LabelTextStyleColon
		{
			get
			{
				return SR.Keys.GetString("LabelTextStyleColon");
			}
		}

		public static string LabelTextTable
		{
			get
			{
				return SR.Keys.GetString("LabelTextTable");
			}
		}

		public static string LabelTextTextColorColon
		{
			get
			{
				return SR.Keys.GetString("LabelTextTextColorColon");
			}
		}

		public static string LabelTextTitleFont
		{
			get
			{
				return SR.Keys.GetString("LabelTextTitleFont");
			}
		}

		public static string LabelTextTitleTextColon
		{
			get
			{
				return SR.Keys.GetString("LabelTextTitleTextColon");
			}
		}

		public static string LabelTextUpper
		{
			get
			{
				return SR.Keys.GetString("LabelTextUpper");
			}
		}

		public static string LabelTextVerticalColon
		{
			get
			{
				return SR.Keys.GetString("LabelTextVerticalColon");
			}
		}

		public static string LabelTextVisible
		{
			get
			{
				return SR.Keys.GetString("LabelTextVisible");
			}
		}

		public static string LabelTextWidthColon
		{
			get
			{
				return SR.Keys.GetString("LabelTextWidthColon");
			}
		}

		public static string LabelTextEditChartItem
		{
			get
			{
				// These three LabelText entries carry no Colon suffix. Their position after the
				// Colon-suffixed ones has no effect, because C# resolves properties by name and
				// none of these getters calls another. The properties can be reordered freely.
				return SR.Keys.GetString("LabelTextEditChartItem");
			}
		}

		public static string LabelTextOpenChartFile
		{
			get
			{
				return SR.Keys.GetString("LabelTextOpenChartFile");
			}
		}

		public static string LabelTextChart
		{
			get
			{
				return SR.Keys.GetString("LabelTextChart");
			}
		}

		public static string AnimationTreeNodeLabels
		{
			get
			{
				// The AnimationTreeNode group starts here. Singular and plural pairs such as
				// Labels and Label, Markers and Marker, or Points and Point each request their own
				// key. They are not derived from one another, so changing one leaves its partner
				// untouched.
				return SR.Keys.GetString("AnimationTreeNodeLabels");
			}
		}

		public static string AnimationTreeNodeMarkers
		{
			get
			{
				return SR.Keys.GetString("AnimationTreeNodeMarkers");
			}
		}

		public static string AnimationTreeNodePoints
		{
			get
			{
				return SR.Keys.GetString("AnimationTreeNodePoints");
			}
		}

		public static string AnimationTreeNodeMarker
		{
			get
			{
				return SR.Keys.GetString("AnimationTreeNodeMarker");
			}
		}

		public static string AnimationTreeNodeLabel
		{
			get
			{
				return SR.Keys.GetString("AnimationTreeNodeLabel");
			}
		}

		public static string AnimationTreeNodePoint
		{
			get
			{
				return SR.Keys.GetString("AnimationTreeNodePoint");
			}
		}

		public static string AnimationTreeNodeAxisX
		{
			get
			{
				// AxisX, AxisY, AxisX2 and AxisY2 are four distinct keys. The trailing digit is
				// part of the literal, so AxisX2 never falls back to the AxisX entry in this code.
				return SR.Keys.GetString("AnimationTreeNodeAxisX");
			}
		}

		public static string AnimationTreeNodeAxisY
		{
			get
			{
				return SR.Keys.GetString("AnimationTreeNodeAxisY");
			}
		}

		public static string AnimationTreeNodeAxisX2
		{
			get
			{
				// This getter, like AnimationTreeNodeAxisY2, passes the digit-suffixed literal
				// exactly as written. Dropping the "2" would make both X and X2 request the same
				// key.
				return SR.Keys.GetString("AnimationTreeNodeAxisX2");
			}
		}

		public static string AnimationTreeNodeAxisY2
		{
			get
			{
				return SR.Keys.GetString("AnimationTreeNodeAxisY2");
			}
		}

		public static string AnimationTreeNodePlottingArea
		{
			get
			{
				return SR.Keys.GetString("AnimationTreeNodePlottingArea");
			}
		}

		public static string AnimationTreeNodeTitles
		{
			get
			{
				return SR.Keys.GetString("AnimationTreeNodeTitles");
			}
		}

		public static string AnimationTreeNodeAnnotations
		{
			get
			{
				return SR.Keys.GetString("AnimationTreeNodeAnnotations");
			}
		}

		public static string AnimationTreeNodeLegends
		{
			get
			{
				return SR.Keys.GetString("AnimationTreeNodeLegends");
			}
		}

		public static string AnimationTreeNodeAxisLine
		{
			get
			{
				// This AxisLine key and the gridline, tick-mark and axis-label keys that follow
				// are independent siblings. They have no shared prefix handling in this code; each
				// literal is spelled out in full.
				return SR.Keys.GetString("AnimationTreeNodeAxisLine");
			}
		}

		public static string AnimationTreeNodeMajorGridlines
		{
			get
			{
				return SR.Keys.GetString("AnimationTreeNodeMajorGridlines");
			}
		}

		public static string AnimationTreeNodeMinorGridlines
		{
			get
			{
				return SR.Keys.GetString("AnimationTreeNodeMinorGridlines");
			}
		}

		public static string AnimationTreeNodeMajorTickMark
		{
			get
			{
				return SR.Keys.GetString("AnimationTreeNodeMajorTickMark");
			}
		}

		public static string AnimationTreeNodeMinorTickMark
		{
			get
			{
				return SR.Keys.GetString("AnimationTreeNodeMinorTickMark");
			}
		}

		public static string AnimationTreeNodeAxisLabels
		{
			get
			{
				return SR.Keys.GetString("AnimationTreeNodeAxisLabels");
			}
		}

		public static string AnimationTreeNodeStripLine
		{
			get
			{
				return SR.Keys.GetString("AnimationTreeNodeStripLine");
			}
		}

		public static string AnimationTreeNodeStripLines
		{
			get
			{
				// StripLines and StripLine above are separate keys that differ only by the final
				// "s". The comparison is purely on the literal passed to GetString.
				return SR.Keys.GetString("AnimationTreeNodeStripLines");
			}
		}

		public static string AnimationTreeNodeInterlacedStriplines
		{
			get
			{
				// The literal keeps the property's exact casing, "Striplines" with a lower-case l,
				// unlike StripLine and StripLines above. Changing that casing in either place
				// alone makes the property name and the requested key differ.
				return SR.Keys.GetString("AnimationTreeNodeInterlacedStriplines");
			}
		}

		public static string DescriptionAttributeRightToLeft
		{
			get
			{
				// The DescriptionAttribute group starts here and runs to the end of the class.
				// Adding an entry means adding one more getter of the same shape whose literal
				// matches a key SR.Keys knows. A property name already used in another part of the
				// partial class SR is a compile-time error, because all parts form one type.
				return SR.Keys.GetString("DescriptionAttributeRightToLeft");
			}
		}

		public static string DescriptionAttributeNameValueCollection
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeNameValueCollection");
			}
		}

		public static string DescriptionAttributeInResizeContent
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeInResizeContent");
			}
		}

		public static string DescriptionAttributeAnimationManager
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeAnimationManager");
			}
		}

		public static string DescriptionAttributeResizingMode
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeResizingMode");
			}
		}

		public static string DescriptionAttributeBlendColors
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeBlendColors");
			}
		}

		public static string DescriptionAttributeBuildColor
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeBuildColor");
			}
		}

		public static string DescriptionAttributeBackImage15
		{
			get
			{
				// BackImage15, BackImage16, BackImage10, BackImage17 and BackImage18 are separate
				// keys. The number is part of the literal, so these entries cannot be merged or
				// renumbered without changing what each property requests.
				return SR.Keys.GetString("DescriptionAttributeBackImage15");
			}
		}

		public static string DescriptionAttributeBackImage16
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeBackImage16");
			}
		}

		public static string DescriptionAttributeChartImageToolTip
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeChartImageToolTip");
			}
		}

		public static string DescriptionAttributeCollectionCoolBarItems
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCollectionCoolBarItems");
			}
		}

		public static string DescriptionAttributeBackImage10
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeBackImage10");
			}
		}

		public static string DescriptionAttributeMarkerImage10
		{
			get
			{
				// MarkerImage10 shares its numeric suffix with BackImage10 but is a different key.
				// Only the full literal decides which entry is requested.
				return SR.Keys.GetString("DescriptionAttributeMarkerImage10");
			}
		}

		public static string DescriptionAttributeDescriptionCommand
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeDescriptionCommand");
			}
		}

		public static string DescriptionAttributeCommandUseLastSubCommand
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCommandUseLastSubCommand");
			}
		}

		public static string DescriptionAttributeCommandStyle
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCommandStyle");
			}
		}

		public static string DescriptionAttributeImageResolution
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeImageResolution");
			}
		}

		public static string DescriptionAttributeCoomandPopupStyle
		{
			get
			{
				// The name is used as it stands, "Coomand", in both the property and the literal.
				// Callers refer to the property name while the lookup uses the literal, so
				// changing either spelling alone would make them disagree. The same holds for
				// DescriptionAttributeCoomandText further down.
				return SR.Keys.GetString("DescriptionAttributeCoomandPopupStyle");
			}
		}

		public static string DescriptionAttributeToolBarAttributeShowInToolbar
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeToolBarAttributeShowInToolbar");
			}
		}

		public static string DescriptionAttributeToolBarAttributesGroupPriority
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeToolBarAttributesGroupPriority");
			}
		}

		public static string DescriptionAttributeFontHelperFindBestStyle
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeFontHelperFindBestStyle");
			}
		}

		public static string DescriptionAttributeAnnotationBaseY
		{
			get
			{
				// AnnotationBaseY appears before AnnotationBaseX, which comes after the Width,
				// Height and ClipToChartArea entries. Declaration order has no effect on the
				// result, since each getter stands alone.
				return SR.Keys.GetString("DescriptionAttributeAnnotationBaseY");
			}
		}

		public static string DescriptionAttributeAnnotationWidth
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeAnnotationWidth");
			}
		}

		public static string DescriptionAttributeAnnotationHeight
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeAnnotationHeight");
			}
		}

		public static string DescriptionAttributeAnnotationClipToChartArea
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeAnnotationClipToChartArea");
			}
		}

		public static string DescriptionAttributeCommandUIItemZOrder
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCommandUIItemZOrder");
			}
		}

		public static string DescriptionAttributeAnnotationBaseX
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeAnnotationBaseX");
			}
		}

		public static string DescriptionAttributeItemInfoHashtable
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeItemInfoHashtable");
			}
		}

		public static string DescriptionAttributeCoolMenuItemImageID5
		{
			get
			{
				// CoolMenuItemImageID5 and CoolMenuItemImageID, declared later, are two keys. The
				// suffix "5" is part of the literal, so neither property returns the other's text.
				return SR.Keys.GetString("DescriptionAttributeCoolMenuItemImageID5");
			}
		}

		public static string DescriptionAttributeCommandImageName
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCommandImageName");
			}
		}

		public static string DescriptionAttributeCommandImageColor
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCommandImageColor");
			}
		}

		public static string DescriptionAttributeChartImageType
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeChartImageType");
			}
		}

		public static string DescriptionAttributeLegendBackImage7
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeLegendBackImage7");
			}
		}

		public static string DescriptionAttributeCoolMenuList
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolMenuList");
			}
		}

		public static string DescriptionAttributeLoadTransparentImage
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeLoadTransparentImage");
			}
		}

		public static string DescriptionAttributeImageMapMapAreaType
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeImageMapMapAreaType");
			}
		}

		/// <summary>
		/// Long compound names such as this one are passed whole. No part of the name is split,
		/// trimmed or combined with a prefix at run time.
		/// </summary>
		public static string DescriptionAttributeCoolBarMouseUpInDropButtonZone
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolBarMouseUpInDropButtonZone");
			}
		}

		public static string DescriptionAttributeCoolBarAdornmentsInMove
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolBarAdornmentsInMove");
			}
		}

		public static string DescriptionAttributeMultiValueSeparator
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeMultiValueSeparator");
			}
		}

		public static string DescriptionAttributeDataSeriesGroupID
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeDataSeriesGroupID");
			}
		}

		public static string DescriptionAttributeCoolMenuItemState
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolMenuItemState");
			}
		}

		public static string DescriptionAttributeBackImage18
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeBackImage18");
			}
		}

		public static string DescriptionAttributeCoomandText
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoomandText");
			}
		}

		public static string DescriptionAttributeCoolBarAdornments
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolBarAdornments");
			}
		}

		public static string DescriptionAttributeChartSizing
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeChartSizing");
			}
		}

		public static string DescriptionAttributeCoolMenuBackgroundColor
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolMenuBackgroundColor");
			}
		}

		public static string DescriptionAttributeCoolBarButtonBehindItem
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolBarButtonBehindItem");
			}
		}

		public static string DescriptionAttributeCoolBarButtonHotFlag
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolBarButtonHotFlag");
			}
		}

		public static string DescriptionAttributeCoolBarButtonLatchedFlag
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolBarButtonLatchedFlag");
			}
		}

		public static string DescriptionAttributeCoolBarButtonPushedFlag
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolBarButtonPushedFlag");
			}
		}

		public static string DescriptionAttributeCoolBarButtonContentDropDownImageSpacing
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolBarButtonContentDropDownImageSpacing");
			}
		}

		public static string DescriptionAttributeCoolBarButtonDropButtonImageLineSpacing
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolBarButtonDropButtonImageLineSpacing");
			}
		}

		public static string DescriptionAttributeCoolBarButtonBorderHeight
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolBarButtonBorderHeight");
			}
		}

		public static string DescriptionAttributeCoolBarButtonBorderWidth
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolBarButtonBorderWidth");
			}
		}

		public static string DescriptionAttributeCoolBarButtonPaddingHeight
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolBarButtonPaddingHeight");
			}
		}

		public static string DescriptionAttributeCoolBarButtonImageTextSpacing
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolBarButtonImageTextSpacing");
			}
		}

		public static string DescriptionAttributeCoolBarDropButtonZone
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolBarDropButtonZone");
			}
		}

		public static string DescriptionAttributeCoolBarComboBox
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolBarComboBox");
			}
		}

		public static string DescriptionAttributeCommandEnabledFlag
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCommandEnabledFlag");
			}
		}

		public static string DescriptionAttributeCommandParameter
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCommandParameter");
			}
		}

		public static string DescriptionAttributeSubCommands
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeSubCommands");
			}
		}

		public static string DescriptionAttributeCommandToggled
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCommandToggled");
			}
		}

		public static string DescriptionAttributeChartCommandType
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeChartCommandType");
			}
		}

		public static string DescriptionAttributeCoolbarSlotBars
		{
			get
			{
				// This literal uses "Coolbar" with a lower-case b, as does
				// DescriptionAttributeCoolbarOwner below, while most neighbours use "CoolBar". The
				// casing is carried into the key exactly as written.
				return SR.Keys.GetString("DescriptionAttributeCoolbarSlotBars");
			}
		}

		public static string DescriptionAttributeCoolBarDockOwner
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolBarDockOwner");
			}
		}

		public static string DescriptionAttributeCoolBarSlotOwner2
		{
			get
			{
				// CoolBarSlotOwner2 and CoolBarSlotOwner, declared later, are distinct keys. The
				// same split applies to CoolBarDockSlotOwner2. A caller must pick the property
				// whose literal names the entry it wants.
				return SR.Keys.GetString("DescriptionAttributeCoolBarSlotOwner2");
			}
		}

		public static string DescriptionAttributeCoolBarRectangleCoolBar
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolBarRectangleCoolBar");
			}
		}

		public static string DescriptionAttributeCoolBarGripper
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolBarGripper");
			}
		}

		public static string DescriptionAttributeCoolBarItemOwner
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolBarItemOwner");
			}
		}

		public static string DescriptionAttributeCoolBarAdornmentsOwner
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolBarAdornmentsOwner");
			}
		}

		public static string DescriptionAttributeCoolBarSlotDrawingOrder
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolBarSlotDrawingOrder");
			}
		}

		public static string DescriptionAttributeCoolBarDockSlotOwner2
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolBarDockSlotOwner2");
			}
		}

		public static string DescriptionAttributeCoolbarOwner
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolbarOwner");
			}
		}

		public static string DescriptionAttributeCoolMenuItemOrganizer
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolMenuItemOrganizer");
			}
		}

		public static string DescriptionAttributeCoolBarAdornmentsGripperState
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolBarAdornmentsGripperState");
			}
		}

		public static string DescriptionAttributeCoolBarDesiredLocation
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolBarDesiredLocation");
			}
		}

		public static string DescriptionAttributeCoolBarDockDesiredSize
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolBarDockDesiredSize");
			}
		}

		public static string DescriptionAttributeCoolBarButtonStyle
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolBarButtonStyle");
			}
		}

		public static string DescriptionAttributeCoolBarButtonDropImage
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolBarButtonDropImage");
			}
		}

		public static string DescriptionAttributeCoolMenuFocusColor
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolMenuFocusColor");
			}
		}

		public static string DescriptionAttributeCommandGroupID
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCommandGroupID");
			}
		}

		public static string DescriptionAttributeCoolBarAdornmentsGripperHeight
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolBarAdornmentsGripperHeight");
			}
		}

		public static string DescriptionAttributeCoolBarSeparatorSeparatorVerticalBorders
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolBarSeparatorSeparatorVerticalBorders");
			}
		}

		public static string DescriptionAttributeCoolMenuItemSeparatorHeight
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolMenuItemSeparatorHeight");
			}
		}

		public static string DescriptionAttributeCoolBarComboBoxHeight
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolBarComboBoxHeight");
			}
		}

		public static string DescriptionAttributeCoolBarTextBoxHeight
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolBarTextBoxHeight");
			}
		}

		public static string DescriptionAttributeCommandID
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCommandID");
			}
		}

		public static string DescriptionAttributeCoolBarButtonImageID
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolBarButtonImageID");
			}
		}

		public static string DescriptionAttributeCoolMenuItemImageID
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolMenuItemImageID");
			}
		}

		public static string DescriptionAttributeCoolBarImageList
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolBarImageList");
			}
		}

		public static string DescriptionAttributeCoolMenuItemImageList
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolMenuItemImageList");
			}
		}

		public static string DescriptionAttributeCoolMenuItemImageIndex
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolMenuItemImageIndex");
			}
		}

		public static string DescriptionAttributeCoolMenuItem
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolMenuItem");
			}
		}

		public static string DescriptionAttributeCoolBarMenuHeight
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolBarMenuHeight");
			}
		}

		public static string DescriptionAttributeCoolBarAdornmentsMouseLastOnMove
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolBarAdornmentsMouseLastOnMove");
			}
		}

		public static string DescriptionAttributeCoolMenuItemImagePadRightOffset
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolMenuItemImagePadRightOffset");
			}
		}

		public static string DescriptionAttributeCoolMenuItemTextOffset
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolMenuItemTextOffset");
			}
		}

		public static string DescriptionAttributeCoolBarButton
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolBarButton");
			}
		}

		public static string DescriptionAttributeCoolBarSeporator
		{
			get
			{
				// This property and DescriptionAttributeCoolBarSeparator further down are both
				// declared, with different literals, "Seporator" and "Separator". Each returns
				// only its own entry, so callers using one will not see text stored under the
				// other.
				return SR.Keys.GetString("DescriptionAttributeCoolBarSeporator");
			}
		}

		public static string DescriptionAttributeCoolBarTextBox5
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolBarTextBox5");
			}
		}

		public static string DescriptionAttributeCoolBarSlotOwner
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolBarSlotOwner");
			}
		}

		public static string DescriptionAttributeCoolMenuItemRightTextPadding
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolMenuItemRightTextPadding");
			}
		}

		public static string DescriptionAttributeCoolMenuProperty
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolMenuProperty");
			}
		}

		public static string DescriptionAttributeCoolMenuItemProperty
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolMenuItemProperty");
			}
		}

		public static string DescriptionAttributeCoolBarRectangle
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolBarRectangle");
			}
		}

		public static string DescriptionAttributeCoolMenuSeparatorColor
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolMenuSeparatorColor");
			}
		}

		public static string DescriptionAttributeCoolBarSeparator
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolBarSeparator");
			}
		}

		public static string DescriptionAttributeCommandShortcut
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCommandShortcut");
			}
		}

		public static string DescriptionAttributeCoolBarButtonShowImageFlag
		{
			get
			{
				// ShowImageFlag and ShowImageFlag2, like ShowTextFlag and ShowTextFlag2 below, are
				// pairs of independent keys. Nothing here makes the suffixed one defer to the
				// plain one.
				return SR.Keys.GetString("DescriptionAttributeCoolBarButtonShowImageFlag");
			}
		}

		public static string DescriptionAttributeCoolBarButtonShowImageFlag2
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolBarButtonShowImageFlag2");
			}
		}

		public static string DescriptionAttributeCoolBarButtonShowTextFlag
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolBarButtonShowTextFlag");
			}
		}

		public static string DescriptionAttributeCoolBarButtonShowTextFlag2
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolBarButtonShowTextFlag2");
			}
		}

		public static string DescriptionAttributeCoolBarDragPositionDelta
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolBarDragPositionDelta");
			}
		}

		public static string DescriptionAttributeCoolMenuItemTextAccelSpacing
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolMenuItemTextAccelSpacing");
			}
		}

		public static string DescriptionAttributeCommandSupportedElements
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCommandSupportedElements");
			}
		}

		public static string DescriptionAttributeDataPointLegendMapAreaType
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeDataPointLegendMapAreaType");
			}
		}

		public static string DescriptionAttributeDataPointLabelMapAreaType
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeDataPointLabelMapAreaType");
			}
		}

		public static string DescriptionAttributeDataPointMapAreaType
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeDataPointMapAreaType");
			}
		}

		public static string DescriptionAttributeCoolBarTextBox
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolBarTextBox");
			}
		}

		public static string DescriptionAttributeCoolMenuTextColor
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolMenuTextColor");
			}
		}

		public static string DescriptionAttributeCoolBarToolTipHandler
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolBarToolTipHandler");
			}
		}

		public static string DescriptionAttributeCoolMenuItemToolTipText5
		{
			get
			{
				// CoolMenuItemToolTipText5, CoolMenuItemToolTipText2 and the plain
				// CoolMenuItemToolTipText declared later are three separate lookups, each with its
				// full literal.
				return SR.Keys.GetString("DescriptionAttributeCoolMenuItemToolTipText5");
			}
		}

		public static string DescriptionAttributeCoolMenuItemToolTipText2
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolMenuItemToolTipText2");
			}
		}

		public static string DescriptionAttributeCommandVisibleEnabledFlag
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCommandVisibleEnabledFlag");
			}
		}

		public static string DescriptionAttributeGripperWidth
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeGripperWidth");
			}
		}

		public static string DescriptionAttributeSeparatorWidth
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeSeparatorWidth");
			}
		}

		public static string DescriptionAttributeComboBoxWidth
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeComboBoxWidth");
			}
		}

		public static string DescriptionAttributeTextBoxWidth
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeTextBoxWidth");
			}
		}

		public static string DescriptionAttributeBackImage17
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeBackImage17");
			}
		}

		public static string DescriptionAttributeCoolMenuItemToolTipText
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolMenuItemToolTipText");
			}
		}

		public static string DescriptionAttributeAxis_ValueType
		{
			get
			{
				// The underscore in this name is also in the key literal. Removing it from either
				// the property or the string alone would make the name callers use and the key
				// requested no longer match.
				return SR.Keys.GetString("DescriptionAttributeAxis_ValueType");
			}
		}

		public static string DescriptionAttributeSuppressCodeExceptions
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeSuppressCodeExceptions");
			}
		}

		public static string DescriptionAttributeNoDataMessage
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeNoDataMessage");
			}
		}

		public static string DescriptionAttributeReverseSeriesOrder
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeReverseSeriesOrder");
			}
		}

		public static string DescriptionAttributeWebProxyBypassList
		{
			get
			{
				// The three WebProxy entries (BypassList, BypassOnLocal and Uri) are plain text
				// lookups. No proxy setting is read or applied here, only the string stored under
				// each key.
				return SR.Keys.GetString("DescriptionAttributeWebProxyBypassList");
			}
		}

		public static string DescriptionAttributeWebProxyBypassOnLocal
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeWebProxyBypassOnLocal");
			}
		}

		public static string DescriptionAttributeWebProxyUri
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeWebProxyUri");
			}
		}

		public static string DescriptionAttributeUserDefined
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeUserDefined");
			}
		}

		public static string DescriptionAttributeCoolMenuItemInfo_EmptyRectangles
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolMenuItemInfo_EmptyRectangles");
			}
		}

		public static string DescriptionAttributeCoolBarSlotCollection_Remove
		{
			get
			{
				// The keys ending in "_Remove" from here through CoolBarItemDictionary_Remove are
				// all distinct. They differ only in the part before the underscore, which keeps
				// each one unique.
				return SR.Keys.GetString("DescriptionAttributeCoolBarSlotCollection_Remove");
			}
		}

		public static string DescriptionAttributeRemove3
		{
			get
			{
				// Remove3 has no underscore and a numeric suffix. It is unrelated by key to the
				// "_Remove" entries around it.
				return SR.Keys.GetString("DescriptionAttributeRemove3");
			}
		}

		public static string DescriptionAttributeCoolBarDockDictionary_Remove
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolBarDockDictionary_Remove");
			}
		}

		public static string DescriptionAttributeCoolBarItemCollection_Remove
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolBarItemCollection_Remove");
			}
		}

		public static string DescriptionAttributeCoolBarRectangleCollection_Remove
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolBarRectangleCollection_Remove");
			}
		}

		public static string DescriptionAttributeCoolBarCollection_Remove
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolBarCollection_Remove");
			}
		}

		public static string DescriptionAttributeCoolBarItemDictionary_Remove
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeCoolBarItemDictionary_Remove");
			}
		}

		public static string DescriptionAttributeChartEvent_GetToolTipText
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeChartEvent_GetToolTipText");
			}
		}

		public static string DescriptionAttributeArrowAnnotation_ArrowSize
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeArrowAnnotation_ArrowSize");
			}
		}

		public static string DescriptionAttributeChartSerializer_Content
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeChartSerializer_Content");
			}
		}

		public static string DescriptionAttributeEnabled
		{
			get
			{
				// DescriptionAttributeEnabled and DescriptionAttributeToolBarAttributes_Enabled,
				// the last property, request different keys. One ends with the same word as the
				// other, but only the full literal is compared.
				return SR.Keys.GetString("DescriptionAttributeEnabled");
			}
		}

		public static string DescriptionAttributeToolBarAttributes_Enabled
		{
			get
			{
				return SR.Keys.GetString("DescriptionAttributeToolBarAttributes_Enabled");
			}
		}
	}
}
