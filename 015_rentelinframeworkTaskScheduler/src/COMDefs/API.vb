' Exposes oleaut32's SYSTEMTIME-to-OLE-date conversion; callers pass the resulting Double to
' Date.FromOADate.
Imports rentelin.framework.TaskScheduler.COMDefs
Imports System

Namespace COMDefs
	Module API

		Public Const TASK_MAX_RUN_TIMES As Integer = 1440

		Public Declare Function SystemTimeToVariantTime Lib "oleaut32.dll" (ByRef lpSystemTime As SYSTEMTIME, ByRef pvtime As Double) As Integer

	End Module

End Namespace
