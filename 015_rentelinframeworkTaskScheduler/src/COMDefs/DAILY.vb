' Holds a daily trigger's day interval, read and written through Trigger.DaysInterval.
Namespace COMDefs
	Friend Structure DAILY
		Public DaysInterval As Short
	End Structure
End Namespace
