/*
 * Thirty-two formula names numbered by position from 0. MovingAverage sits at 21, after
 * RelativeStrengthIndex rather than in alphabetical place. Inserting a member renumbers every
 * later one, which changes any stored numeric value.
 */
namespace Microsoft.Reporting.Chart.WebForms;

internal enum FinancialFormula
{
	AccumulationDistribution,
	AverageTrueRange,
	BollingerBands,
	ChaikinOscillator,
	CommodityChannelIndex,
	DetrendedPriceOscillator,
	EaseOfMovement,
	Envelopes,
	ExponentialMovingAverage,
	Forecasting,
	MACD,
	MassIndex,
	MedianPrice,
	MoneyFlow,
	NegativeVolumeIndex,
	OnBalanceVolume,
	Performance,
	PositiveVolumeIndex,
	PriceVolumeTrend,
	RateOfChange,
	RelativeStrengthIndex,
	MovingAverage,
	StandardDeviation,
	StochasticIndicator,
	TriangularMovingAverage,
	TRIX,
	TypicalPrice,
	VolatilityChaikins,
	VolumeOscillator,
	WeightedClose,
	WeightedMovingAverage,
	WilliamsR
}
