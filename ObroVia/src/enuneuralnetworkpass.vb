' Neural network pass kinds numbered 0 to 5; zero is enuAnalyze, the value an unset field holds.
Option Strict Off
Option Explicit On
<System.Runtime.InteropServices.Guid("3B789035-14AA-4336-A742-6F9A6F8F8DC5")> _
Public Enum enuNeuralNetworkPass
	enuAnalyze = 0
	enuCollectDataInitialize = 1
	enuCollectData = 2
	enuCollectDataFinalize = 3
	enuTrain = 4
	enuTrainPerSymbol = 5
End Enum
