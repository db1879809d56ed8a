' Names four merge content kinds as unsigned 32-bit values numbered from zero.
Namespace Model.GARRETRA.Merge
	Public Enum GarretraMergeContentType As UInt32
		PricePage = 0
		RulePage = 1
		Estimatedtrips = 2
		AgreementPrices = 3
	End Enum
End Namespace
