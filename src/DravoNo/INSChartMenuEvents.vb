' Declares the sink that INSChart.SetMenuEvent accepts: RightClick receives which menu area was
' clicked and its coordinates.
Option Strict On
Option Explicit On

Imports System.Runtime.InteropServices

<Guid("492DDB1E-BE55-4767-B81F-753F946F193B")> _
Public Interface INSChartMenuEvents

	<Guid("687C99F6-E0FA-436E-AFD4-504BBD1E2A0E")> _
	Enum enuChartRightClick
		enuChartRightClickMain
		enuChartRightClickTemplates
		enuChartRightClickTimeFrame
		enuChartRightClickLockLeftDate
		enuChartRightClickSymbol
		enuChartRightClickSynchronization
		enuChartRightClickAutoScale
		enuChevronRightClick
		enuStopsRightClick
	End Enum

	Sub RightClick(ByVal nMenu As enuChartRightClick, _
				  ByVal fX As Single, ByVal fY As Single)


End Interface
