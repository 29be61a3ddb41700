namespace Microsoft.Reporting.Chart.WebForms
{
    /// <summary>
    ///    A strongly-typed resource class, for looking up localized strings, etc.
    /// </summary>
    internal partial class SR {
        
        public static string LabelButtonApply
        {
            get {
                return Keys.GetString("LabelButtonApply");
            }
        }
        public static string LabelButtonCancel
        {
            get {
                return Keys.GetString("LabelButtonCancel");
            }
        }
        public static string LabelButtonCancelWithKey
        {
            get {
                return Keys.GetString("LabelButtonCancelWithKey");
            }
        }
        public static string DesciptionCustomLabelFormatCharacters
        {
            get {
                return Keys.GetString("DesciptionCustomLabelFormatCharacters");
            }
        }
        public static string DescriptionToolTipCustomFormatCharacters
        {
            get {
                return Keys.GetString("DescriptionToolTipCustomFormatCharacters");
            }
        }
        public static string DesciptionCustomLabelFormatSomeCharacters
        {
            get {
                return Keys.GetString("DesciptionCustomLabelFormatSomeCharacters");
            }
        }
        public static string DesciptionCustomLabelEditorTitle
        {
            get {
                return Keys.GetString("DesciptionCustomLabelEditorTitle");
            }
        }
        public static string DesciptionCustomLabelFormatInvalid
        {
            get {
                return Keys.GetString("DesciptionCustomLabelFormatInvalid");
            }
        }
        public static string LabelStatisticalSumOfSquaresBetweenGroups
        {
            get {
                return Keys.GetString("LabelStatisticalSumOfSquaresBetweenGroups");
            }
        }
        public static string LabelStatisticalSumOfSquaresWithinGroups
        {
            get {
                return Keys.GetString("LabelStatisticalSumOfSquaresWithinGroups");
            }
        }
        public static string LabelStatisticalSumOfSquaresTotal
        {
            get {
                return Keys.GetString("LabelStatisticalSumOfSquaresTotal");
            }
        }
        public static string LabelStatisticalDegreesOfFreedomBetweenGroups
        {
            get {
                return Keys.GetString("LabelStatisticalDegreesOfFreedomBetweenGroups");
            }
        }
        public static string LabelStatisticalDegreesOfFreedomWithinGroups
        {
            get {
                return Keys.GetString("LabelStatisticalDegreesOfFreedomWithinGroups");
            }
        }
        public static string LabelStatisticalDegreesOfFreedomTotal
        {
            get {
                return Keys.GetString("LabelStatisticalDegreesOfFreedomTotal");
            }
        }
        public static string LabelStatisticalMeanSquareVarianceBetweenGroups
        {
            get {
                return Keys.GetString("LabelStatisticalMeanSquareVarianceBetweenGroups");
            }
        }
        public static string LabelStatisticalMeanSquareVarianceWithinGroups
        {
            get {
                return Keys.GetString("LabelStatisticalMeanSquareVarianceWithinGroups");
            }
        }
        public static string LabelStatisticalFRatio
        {
            get {
                return Keys.GetString("LabelStatisticalFRatio");
            }
        }
        public static string LabelStatisticalFCrit
        {
            get {
                return Keys.GetString("LabelStatisticalFCrit");
            }
        }
        public static string LabelStatisticalCorrelation
        {
            get {
                return Keys.GetString("LabelStatisticalCorrelation");
            }
        }
        public static string LabelStatisticalCovariance
        {
            get {
                return Keys.GetString("LabelStatisticalCovariance");
            }
        }
        public static string LabelStatisticalProbability
        {
            get {
                return Keys.GetString("LabelStatisticalProbability");
            }
        }
        public static string LabelStatisticalAverage
        {
            get {
                return Keys.GetString("LabelStatisticalAverage");
            }
        }
        public static string LabelStatisticalVariance
        {
            get {
                return Keys.GetString("LabelStatisticalVariance");
            }
        }
        public static string LabelStatisticalMedian
        {
            get {
                return Keys.GetString("LabelStatisticalMedian");
            }
        }
        public static string LabelStatisticalBetaFunction
        {
            get {
                return Keys.GetString("LabelStatisticalBetaFunction");
            }
        }
        public static string LabelStatisticalGammaFunction
        {
            get {
                return Keys.GetString("LabelStatisticalGammaFunction");
            }
        }
        public static string LabelStatisticalTheFirstGroupMean
        {
            get {
                return Keys.GetString("LabelStatisticalTheFirstGroupMean");
            }
        }
        public static string LabelStatisticalTheSecondGroupMean
        {
            get {
                return Keys.GetString("LabelStatisticalTheSecondGroupMean");
            }
        }
        public static string LabelStatisticalTheFirstGroupVariance
        {
            get {
                return Keys.GetString("LabelStatisticalTheFirstGroupVariance");
            }
        }
        public static string LabelStatisticalTheSecondGroupVariance
        {
            get {
                return Keys.GetString("LabelStatisticalTheSecondGroupVariance");
            }
        }
        public static string LabelStatisticalFValue
        {
            get {
                return Keys.GetString("LabelStatisticalFValue");
            }
        }
        public static string LabelStatisticalFCriticalValueOneTail
        {
            get {
                return Keys.GetString("LabelStatisticalFCriticalValueOneTail");
            }
        }
        public static string LabelStatisticalZValue
        {
            get {
                return Keys.GetString("LabelStatisticalZValue");
            }
        }
        public static string LabelStatisticalZCriticalValueOneTail
        {
            get {
                return Keys.GetString("LabelStatisticalZCriticalValueOneTail");
            }
        }
        public static string LabelStatisticalZCriticalValueTwoTail
        {
            get {
                return Keys.GetString("LabelStatisticalZCriticalValueTwoTail");
            }
        }
        public static string LabelStatisticalPZLessEqualSmallZOneTail
        {
            get {
                return Keys.GetString("LabelStatisticalPZLessEqualSmallZOneTail");
            }
        }
        public static string LabelStatisticalPZLessEqualSmallZTwoTail
        {
            get {
                return Keys.GetString("LabelStatisticalPZLessEqualSmallZTwoTail");
            }
        }
        public static string LabelStatisticalPFLessEqualSmallFOneTail
        {
            get {
                return Keys.GetString("LabelStatisticalPFLessEqualSmallFOneTail");
            }
        }
        public static string LabelStatisticalTValue
        {
            get {
                return Keys.GetString("LabelStatisticalTValue");
            }
        }
        public static string LabelStatisticalDegreeOfFreedom
        {
            get {
                return Keys.GetString("LabelStatisticalDegreeOfFreedom");
            }
        }
        public static string LabelStatisticalPTLessEqualSmallTOneTail
        {
            get {
                return Keys.GetString("LabelStatisticalPTLessEqualSmallTOneTail");
            }
        }
        public static string LabelStatisticalSmallTCrititcalOneTail
        {
            get {
                return Keys.GetString("LabelStatisticalSmallTCrititcalOneTail");
            }
        }
        public static string LabelStatisticalPTLessEqualSmallTTwoTail
        {
            get {
                return Keys.GetString("LabelStatisticalPTLessEqualSmallTTwoTail");
            }
        }
        public static string LabelStatisticalSmallTCrititcalTwoTail
        {
            get {
                return Keys.GetString("LabelStatisticalSmallTCrititcalTwoTail");
            }
        }
        public static string TraceMessageBeginDrawingChartLegend
        {
            get {
                return Keys.GetString("TraceMessageBeginDrawingChartLegend");
            }
        }
        public static string TraceMessageEndDrawingChartLegend
        {
            get {
                return Keys.GetString("TraceMessageEndDrawingChartLegend");
            }
        }
        public static string TraceMessageStartChartControlRenderingAsInteractiveImageTag
        {
            get {
                return Keys.GetString("TraceMessageStartChartControlRenderingAsInteractiveImageTag");
            }
        }
        
        public static string TraceMessageStartChartControlRenderingAsImageTag
        {
            get {
                return Keys.GetString("TraceMessageStartChartControlRenderingAsImageTag");
            }
        }
        
        public static string TraceMessageStartChartControlRenderingAsImageMap
        {
            get {
                return Keys.GetString("TraceMessageStartChartControlRenderingAsImageMap");
            }
        }
        
        public static string TraceMessageStartChartControlRenderingAsInputTag
        {
            get {
                return Keys.GetString("TraceMessageStartChartControlRenderingAsInputTag");
            }
        }
        
        public static string TraceMessageStartChartControlRenderingAsBinaryStream
        {
            get {
                return Keys.GetString("TraceMessageStartChartControlRenderingAsBinaryStream");
            }
        }
        
        public static string TraceMessageEndChartControlRendering
        {
            get {
                return Keys.GetString("TraceMessageEndChartControlRendering");
            }
        }
        
        public static string DesignerVerbWizard
        {
            get {
                return Keys.GetString("DesignerVerbWizard");
            }
        }
        
        public static string DesignerVerbLoadTemplate
        {
            get {
                return Keys.GetString("DesignerVerbLoadTemplate");
            }
        }
        
        public static string DesignerVerbCreateTemplate
        {
            get {
                return Keys.GetString("DesignerVerbCreateTemplate");
            }
        }
        
        public static string DesignerVerbReset
        {
            get {
                return Keys.GetString("DesignerVerbReset");
            }
        }
        
        public static string MessagePrecisionInvalid
        {
            get {
                return Keys.GetString("MessagePrecisionInvalid");
            }
        }
        
        public static string MessageChangingChartAreaPositionProperty
        {
            get {
                return Keys.GetString("MessageChangingChartAreaPositionProperty");
            }
        }
        
        public static string MessageChangingChartAreaPositionConfirmAutomatic
        {
            get {
                return Keys.GetString("MessageChangingChartAreaPositionConfirmAutomatic");
            }
        }
        
        public static string MessageChangingChartAreaPositionConfirmCustom
        {
            get {
                return Keys.GetString("MessageChangingChartAreaPositionConfirmCustom");
            }
        }
        
        public static string MessagePrecisionValidValue
        {
            get {
                return Keys.GetString("MessagePrecisionValidValue");
            }
        }
        
        public static string MessageChartException
        {
            get {
                return Keys.GetString("MessageChartException");
            }
        }
        
        public static string MessageSite
        {
            get {
                return Keys.GetString("MessageSite");
            }
        }
        
        public static string MessageStackTrace
        {
            get {
                return Keys.GetString("MessageStackTrace");
            }
        }
        
        public static string MessageWizardTitle
        {
            get {
                return Keys.GetString("MessageWizardTitle");
            }
        }
        
        public static string MessageChartTitle
        {
            get {
                return Keys.GetString("MessageChartTitle");
            }
        }
        
        public static string MessageChartSpecialEditionTitle
        {
            get {
                return Keys.GetString("MessageChartSpecialEditionTitle");
            }
        }
        
        public static string MessageSvgConverterTitle
        {
            get {
                return Keys.GetString("MessageSvgConverterTitle");
            }
        }
        
        public static string MessageUnableToLocateWizartAssemblyFile
        {
            get {
                return Keys.GetString("MessageUnableToLocateWizartAssemblyFile");
            }
        }
        
        public static string MessageUnableToLocateWizartAssemblyFileConfirm
        {
            get {
                return Keys.GetString("MessageUnableToLocateWizartAssemblyFileConfirm");
            }
        }
        
        public static string MessageCommandIsNotSupported
        {
            get {
                return Keys.GetString("MessageCommandIsNotSupported");
            }
        }
        
        public static string MessageObjectCannotBeDeleted
        {
            get {
                return Keys.GetString("MessageObjectCannotBeDeleted");
            }
        }
        
        public static string MessageCannotDeleteLastChartArea
        {
            get {
                return Keys.GetString("MessageCannotDeleteLastChartArea");
            }
        }
        
        public static string MessageTitleConfirmation
        {
            get {
                return Keys.GetString("MessageTitleConfirmation");
            }
        }
        
        public static string MessageTitleConfirm
        {
            get {
                return Keys.GetString("MessageTitleConfirm");
            }
        }
        
        public static string MessageTitleInformation
        {
            get {
                return Keys.GetString("MessageTitleInformation");
            }
        }
        
        public static string MessageSerializerCanNotCreateCollection
        {
            get {
                return Keys.GetString("MessageSerializerCanNotCreateCollection");
            }
        }
        
        public static string MethodTransactionAddSeries
        {
            get {
                return Keys.GetString("MethodTransactionAddSeries");
            }
        }
        
        public static string MethodTransactionAddChartArea
        {
            get {
                return Keys.GetString("MethodTransactionAddChartArea");
            }
        }
        
        public static string MethodTransactionAddDataSource
        {
            get {
                return Keys.GetString("MethodTransactionAddDataSource");
            }
        }
        
        public static string MethodTransactionDeleteSeries
        {
            get {
                return Keys.GetString("MethodTransactionDeleteSeries");
            }
        }
        
        public static string ActionMemberDataSource
        {
            get {
                return Keys.GetString("ActionMemberDataSource");
            }
        }
        
        public static string ActionMemberPalette
        {
            get {
                return Keys.GetString("ActionMemberPalette");
            }
        }
        
        public static string ActionMemberBorderStyle
        {
            get {
                return Keys.GetString("ActionMemberBorderStyle");
            }
        }
        
        public static string ActionMemberBorderColor
        {
            get {
                return Keys.GetString("ActionMemberBorderColor");
            }
        }
        
        public static string ActionMemberAddChartAreaDots
        {
            get {
                return Keys.GetString("ActionMemberAddChartAreaDots");
            }
        }
        
        public static string ActionMemberChartType
        {
            get {
                return Keys.GetString("ActionMemberChartType");
            }
        }
        
        public static string ActionMemberImageType
        {
            get {
                return Keys.GetString("ActionMemberImageType");
            }
        }
        
        public static string ActionMemberAnimationTheme
        {
            get {
                return Keys.GetString("ActionMemberAnimationTheme");
            }
        }
        
        public static string ActionMemberTitle
        {
            get {
                return Keys.GetString("ActionMemberTitle");
            }
        }
        
        public static string ActionMemberTitlePlacement
        {
            get {
                return Keys.GetString("ActionMemberTitlePlacement");
            }
        }
        
        public static string ActionMemberShowLegend
        {
            get {
                return Keys.GetString("ActionMemberShowLegend");
            }
        }
        
        public static string ActionMemberLegendPlacement
        {
            get {
                return Keys.GetString("ActionMemberLegendPlacement");
            }
        }
        
        public static string ActionMemberEnableToolbar
        {
            get {
                return Keys.GetString("ActionMemberEnableToolbar");
            }
        }
        
        public static string ActionMemberEnableContextMenu
        {
            get {
                return Keys.GetString("ActionMemberEnableContextMenu");
            }
        }
        
        public static string ActionMemberBackColor
        {
            get {
                return Keys.GetString("ActionMemberBackColor");
            }
        }
        
        public static string ActionMemberBackGradientEndColor
        {
            get {
                return Keys.GetString("ActionMemberBackGradientEndColor");
            }
        }
        
        public static string ActionMemberBackGradientType
        {
            get {
                return Keys.GetString("ActionMemberBackGradientType");
            }
        }
        
        public static string ActionMemberBorderLineColor
        {
            get {
                return Keys.GetString("ActionMemberBorderLineColor");
            }
        }
        
        public static string ActionMemberBorderLineWidth
        {
            get {
                return Keys.GetString("ActionMemberBorderLineWidth");
            }
        }
        
        public static string ActionMemberLegendStyle
        {
            get {
                return Keys.GetString("ActionMemberLegendStyle");
            }
        }
        
        public static string ActionMemberAutoFitText
        {
            get {
                return Keys.GetString("ActionMemberAutoFitText");
            }
        }
        
        public static string ActionMemberEquallySpacedItems
        {
            get {
                return Keys.GetString("ActionMemberEquallySpacedItems");
            }
        }
        
        public static string ActionMemberDocking
        {
            get {
                return Keys.GetString("ActionMemberDocking");
            }
        }
        
        public static string ActionMemberAlignment
        {
            get {
                return Keys.GetString("ActionMemberAlignment");
            }
        }
        
        public static string ActionMemberDockToChartArea
        {
            get {
                return Keys.GetString("ActionMemberDockToChartArea");
            }
        }
        
        public static string ActionMemberDockInsideChartArea
        {
            get {
                return Keys.GetString("ActionMemberDockInsideChartArea");
            }
        }
        
        public static string ActionMemberBorderWidth
        {
            get {
                return Keys.GetString("ActionMemberBorderWidth");
            }
        }
        
        public static string ActionMemberShadowOffset
        {
            get {
                return Keys.GetString("ActionMemberShadowOffset");
            }
        }
        
        public static string ActionMemberFont
        {
            get {
                return Keys.GetString("ActionMemberFont");
            }
        }
        
        public static string ActionMemberFontColor
        {
            get {
                return Keys.GetString("ActionMemberFontColor");
            }
        }
        
        public static string ActionMemberDeleteChartAreaDots
        {
            get {
                return Keys.GetString("ActionMemberDeleteChartAreaDots");
            }
        }
        
        public static string ActionMemberAddNewSeriesDots
        {
            get {
                return Keys.GetString("ActionMemberAddNewSeriesDots");
            }
        }
        public static string ActionMemberEnable3D
        {
            get {
                return Keys.GetString("ActionMemberEnable3D");
            }
        }
        
        public static string ActionMemberDeleteSeriesDots
        {
            get {
                return Keys.GetString("ActionMemberDeleteSeriesDots");
            }
        }
        
        public static string ActionMemberTooltip
        {
            get {
                return Keys.GetString("ActionMemberTooltip");
            }
        }
        
        public static string ActionMemberText
        {
            get {
                return Keys.GetString("ActionMemberText");
            }
        }
        
        public static string ActionMemberStyle
        {
            get {
                return Keys.GetString("ActionMemberStyle");
            }
        }
        
        public static string ActionMemberAreaSmartLabels
        {
            get {
                return Keys.GetString("ActionMemberAreaSmartLabels");
            }
        }
        
        public static string ActionMemberAlignOrientation
        {
            get {
                return Keys.GetString("ActionMemberAlignOrientation");
            }
        }
        
        public static string ActionMemberAlignType
        {
            get {
                return Keys.GetString("ActionMemberAlignType");
            }
        }
        
        public static string ActionMemberAlignWithChartArea
        {
            get {
                return Keys.GetString("ActionMemberAlignWithChartArea");
            }
        }
        
        public static string ActionMemberClustered
        {
            get {
                return Keys.GetString("ActionMemberClustered");
            }
        }
        
        public static string ActionMemberRightAngleAxes
        {
            get {
                return Keys.GetString("ActionMemberRightAngleAxes");
            }
        }
        
        public static string ActionMemberType
        {
            get {
                return Keys.GetString("ActionMemberType");
            }
        }
        
        public static string ActionMemberChartArea
        {
            get {
                return Keys.GetString("ActionMemberChartArea");
            }
        }
        
        public static string ActionMemberValueMemberX
        {
            get {
                return Keys.GetString("ActionMemberValueMemberX");
            }
        }
        
        public static string ActionMemberValueMembersY
        {
            get {
                return Keys.GetString("ActionMemberValueMembersY");
            }
        }
        
        public static string ActionMemberShowLabelAsValue
        {
            get {
                return Keys.GetString("ActionMemberShowLabelAsValue");
            }
        }
        
        public static string ActionMemberLabelFormat
        {
            get {
                return Keys.GetString("ActionMemberLabelFormat");
            }
        }
        
        public static string ActionMemberSmartLabels
        {
            get {
                return Keys.GetString("ActionMemberSmartLabels");
            }
        }
        
        public static string ActionMemberMarkerStyle
        {
            get {
                return Keys.GetString("ActionMemberMarkerStyle");
            }
        }
        
        public static string ActionMemberMarkerColor
        {
            get {
                return Keys.GetString("ActionMemberMarkerColor");
            }
        }
        
        public static string ActionMemberMarkerSize
        {
            get {
                return Keys.GetString("ActionMemberMarkerSize");
            }
        }
        
        public static string ActionMemberColor
        {
            get {
                return Keys.GetString("ActionMemberColor");
            }
        }
        
        public static string ActionMemberEnableMajorGrid
        {
            get {
                return Keys.GetString("ActionMemberEnableMajorGrid");
            }
        }
        
        public static string ActionMemberEnableMajorTickMark
        {
            get {
                return Keys.GetString("ActionMemberEnableMajorTickMark");
            }
        }
        
        public static string ActionMemberLogarithmic
        {
            get {
                return Keys.GetString("ActionMemberLogarithmic");
            }
        }
        
        public static string ActionMemberReverse
        {
            get {
                return Keys.GetString("ActionMemberReverse");
            }
        }
        
        public static string ActionMemberStartFromZero
        {
            get {
                return Keys.GetString("ActionMemberStartFromZero");
            }
        }
        
        public static string ActionMemberLineColor
        {
            get {
                return Keys.GetString("ActionMemberLineColor");
            }
        }
        
        public static string ActionMemberLineWidth
        {
            get {
                return Keys.GetString("ActionMemberLineWidth");
            }
        }
        
        public static string ActionMemberInterlaced
        {
            get {
                return Keys.GetString("ActionMemberInterlaced");
            }
        }
        
        public static string ActionMemberInterlacedColor
        {
            get {
                return Keys.GetString("ActionMemberInterlacedColor");
            }
        }
        
        public static string ActionMemberStartCap
        {
            get {
                return Keys.GetString("ActionMemberStartCap");
            }
        }
        
        public static string ActionMemberEndCap
        {
            get {
                return Keys.GetString("ActionMemberEndCap");
            }
        }
        
        public static string ActionMethodProperties
        {
            get {
                return Keys.GetString("ActionMethodProperties");
            }
        }
        
        public static string ActionGroupData
        {
            get {
                return Keys.GetString("ActionGroupData");
            }
        }
        
        public static string ActionGroupChart
        {
            get {
                return Keys.GetString("ActionGroupChart");
            }
        }
        
        public static string ActionGroupAppearance
        {
            get {
                return Keys.GetString("ActionGroupAppearance");
            }
        }
        
        public static string ActionGroupAppearance1
        {
            get {
                return Keys.GetString("ActionGroupAppearance1");
            }
        }
        
        public static string ActionGroupLegend
        {
            get {
                return Keys.GetString("ActionGroupLegend");
            }
        }
        
        public static string ActionGroupDocking
        {
            get {
                return Keys.GetString("ActionGroupDocking");
            }
        }
        
        public static string ActionGroupTitle
        {
            get {
                return Keys.GetString("ActionGroupTitle");
            }
        }
        
        public static string ActionGroupChartArea
        {
            get {
                return Keys.GetString("ActionGroupChartArea");
            }
        }
        
        public static string ActionGroupAlignment
        {
            get {
                return Keys.GetString("ActionGroupAlignment");
            }
        }
        
        public static string ActionGroupChart3D
        {
            get {
                return Keys.GetString("ActionGroupChart3D");
            }
        }
        
        public static string ActionGroupSeries
        {
            get {
                return Keys.GetString("ActionGroupSeries");
            }
        }
        
        public static string ActionGroupLabels
        {
            get {
                return Keys.GetString("ActionGroupLabels");
            }
        }
        
        public static string ActionGroupMarkers
        {
            get {
                return Keys.GetString("ActionGroupMarkers");
            }
        }
        
        public static string ActionGroupAxis
        {
            get {
                return Keys.GetString("ActionGroupAxis");
            }
        }
        
        public static string ActionGroupAxisView
        {
            get {
                return Keys.GetString("ActionGroupAxisView");
            }
        }
        
        public static string ActionGroupAnnotation
        {
            get {
                return Keys.GetString("ActionGroupAnnotation");
            }
        }
        
        public static string TitleAxisX
        {
            get {
                return Keys.GetString("TitleAxisX");
            }
        }
        
        public static string TitleAxisY
        {
            get {
                return Keys.GetString("TitleAxisY");
            }
        }
        
        public static string TitleAxisX2
        {
            get {
                return Keys.GetString("TitleAxisX2");
            }
        }
        
        public static string TitleAxisY2
        {
            get {
                return Keys.GetString("TitleAxisY2");
            }
        }
        
        public static string FormulaNamePriceIndicators
        {
            get {
                return Keys.GetString("FormulaNamePriceIndicators");
            }
        }
        
        public static string FormulaNameGeneralTechnicalIndicators
        {
            get {
                return Keys.GetString("FormulaNameGeneralTechnicalIndicators");
            }
        }
        
        public static string FormulaNameTechnicalVolumeIndicators
        {
            get {
                return Keys.GetString("FormulaNameTechnicalVolumeIndicators");
            }
        }
        
        public static string FormulaNameOscillator
        {
            get {
                return Keys.GetString("FormulaNameOscillator");
            }
        }
        
        public static string FormulaNameGeneralFormulas
        {
            get {
                return Keys.GetString("FormulaNameGeneralFormulas");
            }
        }
        
        public static string FormulaNameTimeSeriesAndForecasting
        {
            get {
                return Keys.GetString("FormulaNameTimeSeriesAndForecasting");
            }
        }
        
        public static string FormulaNameStatisticalAnalysis
        {
            get {
                return Keys.GetString("FormulaNameStatisticalAnalysis");
            }
        }
        
        public static string FormulaNameVolumeIndicators
        {
            get {
                return Keys.GetString("FormulaNameVolumeIndicators");
            }
        }
        
        public static string LabelText3DSeries
        {
            get {
                return Keys.GetString("LabelText3DSeries");
            }
        }
        
        public static string LabelTextAngleColon
        {
            get {
                return Keys.GetString("LabelTextAngleColon");
            }
        }
        
        public static string LabelTextAutoColon
        {
            get {
                return Keys.GetString("LabelTextAutoColon");
            }
        }
        
        public static string LabelTextAutomaticLegendText
        {
            get {
                return Keys.GetString("LabelTextAutomaticLegendText");
            }
        }
        
        public static string LabelTextAutoSizeColon
        {
            get {
                return Keys.GetString("LabelTextAutoSizeColon");
            }
        }
        
        public static string LabelTextAxis
        {
            get {
                return Keys.GetString("LabelTextAxis");
            }
        }
        
        public static string LabelTextAxisTitle
        {
            get {
                return Keys.GetString("LabelTextAxisTitle");
            }
        }
        
        public static string LabelTextBackground
        {
            get {
                return Keys.GetString("LabelTextBackground");
            }
        }
        
        public static string LabelTextBold
        {
            get {
                return Keys.GetString("LabelTextBold");
            }
        }
        
        public static string LabelTextItalic
        {
            get {
                return Keys.GetString("LabelTextItalic");
            }
        }
        
        public static string LabelTextStrikeout
        {
            get {
                return Keys.GetString("LabelTextStrikeout");
            }
        }
        
        public static string LabelTextUnderline
        {
            get {
                return Keys.GetString("LabelTextUnderline");
            }
        }
        
        public static string LabelTextBorderAndLine
        {
            get {
                return Keys.GetString("LabelTextBorderAndLine");
            }
        }
        
        public static string LabelTextBoth
        {
            get {
                return Keys.GetString("LabelTextBoth");
            }
        }
        
        public static string LabelTextCancel
        {
            get {
                return Keys.GetString("LabelTextCancel");
            }
        }
        
        public static string LabelTextOK
        {
            get {
                return Keys.GetString("LabelTextOK");
            }
        }
        
        public static string LabelTextApply
        {
            get {
                return Keys.GetString("LabelTextApply");
            }
        }
        
        public static string LabelTextChartNbspTypeColon
        {
            get {
                return Keys.GetString("LabelTextChartNbspTypeColon");
            }
        }
        
        public static string LabelTextChartTitle
        {
            get {
                return Keys.GetString("LabelTextChartTitle");
            }
        }
        
        public static string LabelTextClusteredColon
        {
            get {
                return Keys.GetString("LabelTextClusteredColon");
            }
        }
        
        public static string LabelTextColor2Colon
        {
            get {
                return Keys.GetString("LabelTextColor2Colon");
            }
        }
        
        public static string LabelTextColorColon
        {
            get {
                return Keys.GetString("LabelTextColorColon");
            }
        }
        
        public static string LabelTextColumn
        {
            get {
                return Keys.GetString("LabelTextColumn");
            }
        }
        
        public static string LabelTextDepthColon
        {
            get {
                return Keys.GetString("LabelTextDepthColon");
            }
        }
        
        public static string LabelTextEnable3DColon
        {
            get {
                return Keys.GetString("LabelTextEnable3DColon");
            }
        }
        
        public static string LabelTextErrorBarsStyle
        {
            get {
                return Keys.GetString("LabelTextErrorBarsStyle");
            }
        }
        
        public static string LabelTextErrorCalculation
        {
            get {
                return Keys.GetString("LabelTextErrorCalculation");
            }
        }
        
        public static string LabelTextFixedValueColon
        {
            get {
                return Keys.GetString("LabelTextFixedValueColon");
            }
        }
        
        public static string LabelTextFont
        {
            get {
                return Keys.GetString("LabelTextFont");
            }
        }
        
        public static string LabelTextFontAndSize
        {
            get {
                return Keys.GetString("LabelTextFontAndSize");
            }
        }
        
        public static string LabelTextFontColon
        {
            get {
                return Keys.GetString("LabelTextFontColon");
            }
        }
        
        public static string LabelTextFontEffects
        {
            get {
                return Keys.GetString("LabelTextFontEffects");
            }
        }
        
        public static string LabelTextFormatAndPrecision
        {
            get {
                return Keys.GetString("LabelTextFormatAndPrecision");
            }
        }
        
        public static string LabelTextFormula
        {
            get {
                return Keys.GetString("LabelTextFormula");
            }
        }
        
        public static string LabelTextGapDepthColon
        {
            get {
                return Keys.GetString("LabelTextGapDepthColon");
            }
        }
        
        public static string LabelTextGradientColon
        {
            get {
                return Keys.GetString("LabelTextGradientColon");
            }
        }
        
        public static string LabelTextHatchingColon
        {
            get {
                return Keys.GetString("LabelTextHatchingColon");
            }
        }
        
        public static string LabelTextHorizontalColon
        {
            get {
                return Keys.GetString("LabelTextHorizontalColon");
            }
        }
        
        public static string LabelTextInsideChartAreaColon
        {
            get {
                return Keys.GetString("LabelTextInsideChartAreaColon");
            }
        }
        
        public static string LabelTextInterlacedStrips
        {
            get {
                return Keys.GetString("LabelTextInterlacedStrips");
            }
        }
        
        public static string LabelTextLegendPlacement
        {
            get {
                return Keys.GetString("LabelTextLegendPlacement");
            }
        }
        
        public static string LabelTextLegendText
        {
            get {
                return Keys.GetString("LabelTextLegendText");
            }
        }
        
        public static string LabelTextLower
        {
            get {
                return Keys.GetString("LabelTextLower");
            }
        }
        
        public static string LabelTextMajorGrids
        {
            get {
                return Keys.GetString("LabelTextMajorGrids");
            }
        }
        
        public static string LabelTextMinorGrids
        {
            get {
                return Keys.GetString("LabelTextMinorGrids");
            }
        }
        
        public static string LabelTextNone
        {
            get {
                return Keys.GetString("LabelTextNone");
            }
        }
        
        public static string LabelTextNotSet
        {
            get {
                return Keys.GetString("LabelTextNotSet");
            }
        }
        
        public static string LabelTextParameters
        {
            get {
                return Keys.GetString("LabelTextParameters");
            }
        }
        
        public static string LabelTextPercentageColon
        {
            get {
                return Keys.GetString("LabelTextPercentageColon");
            }
        }
        
        public static string LabelTextPeriodColon
        {
            get {
                return Keys.GetString("LabelTextPeriodColon");
            }
        }
        
        public static string LabelTextPerspectiveColon
        {
            get {
                return Keys.GetString("LabelTextPerspectiveColon");
            }
        }
        
        public static string LabelTextPlacementColon
        {
            get {
                return Keys.GetString("LabelTextPlacementColon");
            }
        }
        
        public static string LabelTextPolynominalDegreeColon
        {
            get {
                return Keys.GetString("LabelTextPolynominalDegreeColon");
            }
        }
        
        public static string LabelTextPosition
        {
            get {
                return Keys.GetString("LabelTextPosition");
            }
        }
        
        public static string LabelTextReversed
        {
            get {
                return Keys.GetString("LabelTextReversed");
            }
        }
        
        public static string LabelTextRightAngleAxesColon
        {
            get {
                return Keys.GetString("LabelTextRightAngleAxesColon");
            }
        }
        
        public static string LabelTextRotation
        {
            get {
                return Keys.GetString("LabelTextRotation");
            }
        }
        
        public static string LabelTextRow
        {
            get {
                return Keys.GetString("LabelTextRow");
            }
        }
    }
 }
