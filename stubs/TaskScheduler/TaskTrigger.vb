' Stand-in for a Task Scheduler 1.0 trigger (ITaskTrigger): reads and writes one TASK_TRIGGER of its
' work item, describes it, and works out its next start.
Imports System.Globalization

<ComVisible(True), ClassInterface(ClassInterfaceType.None)>
Public Class TaskTrigger
    Implements ITaskTriggerServer

    Private ReadOnly m_Item As WorkItem
    Private ReadOnly m_Index As Short

    Friend Sub New(ByVal item As WorkItem, ByVal index As Short)
        m_Item = item
        m_Index = index
    End Sub

    Private Sub SetTrigger(ByRef pTrigger As TASK_TRIGGER) Implements ITaskTriggerServer.SetTrigger
        If pTrigger.TriggerType < 0 OrElse pTrigger.TriggerType > 7 Then Throw New ArgumentException("Unknown trigger type.")
        m_Item.m_Job.Triggers(m_Index) = WorkItem.ToBytes(pTrigger)
    End Sub

    Private Sub GetTrigger(ByRef pTrigger As TASK_TRIGGER) Implements ITaskTriggerServer.GetTrigger
        pTrigger = WorkItem.FromBytes(m_Item.m_Job.Triggers(m_Index))
    End Sub

    Private Function GetTriggerString() As IntPtr Implements ITaskTriggerServer.GetTriggerString
        Return Marshal.StringToCoTaskMemUni(Describe())
    End Function

    Friend Function Describe() As String
        Dim t As TASK_TRIGGER = WorkItem.FromBytes(m_Item.m_Job.Triggers(m_Index))
        ' The text is the stub's own English, with 24-hour times and ISO dates in the invariant
        ' culture, not the localized wording Windows gives for a trigger.
        Dim at As String = String.Format("At {0:00}:{1:00}", t.wStartHour, t.wStartMinute)
        Dim starting As String = String.Format(", starting {0:0000}-{1:00}-{2:00}", t.wBeginYear, t.wBeginMonth, t.wBeginDay)
        Select Case t.TriggerType
            Case 0 : Return at & " on " & String.Format("{0:0000}-{1:00}-{2:00}", t.wBeginYear, t.wBeginMonth, t.wBeginDay)
            Case 1 : Return at & " every " & t.Type.Daily.DaysInterval & " day(s)" & starting
            Case 2 : Return at & " every " & DayNames(t.Type.Weekly.rgfDaysOfTheWeek) & " of every " & t.Type.Weekly.WeeksInterval & " week(s)" & starting
            Case 3 : Return at & " on day(s) " & String.Join(", ", Bits(t.Type.MonthlyDate.rgfDays, 31).Select(Function(b) (b + 1).ToString())) & " of " & MonthNames(t.Type.MonthlyDate.rgfMonths) & starting
            Case 4 : Return at & " on week " & t.Type.MonthlyDOW.wWhichWeek & " " & DayNames(t.Type.MonthlyDOW.rgfDaysOfTheWeek) & " of " & MonthNames(t.Type.MonthlyDOW.rgfMonths) & starting
            Case 5 : Return "Run when idle"
            Case 6 : Return "At system startup"
            Case Else : Return "At logon"
        End Select
    End Function

    Private Shared Function Bits(ByVal mask As Integer, ByVal count As Integer) As IEnumerable(Of Integer)
        Return Enumerable.Range(0, count).Where(Function(b) (mask And (1 << b)) <> 0)
    End Function

    Private Shared Function DayNames(ByVal mask As Short) As String
        Return String.Join(", ", Bits(mask, 7).Select(Function(b) CultureInfo.InvariantCulture.DateTimeFormat.DayNames(b)))
    End Function

    Private Shared Function MonthNames(ByVal mask As Short) As String
        Return String.Join(", ", Bits(mask, 12).Select(Function(b) CultureInfo.InvariantCulture.DateTimeFormat.MonthNames(b)))
    End Function

    ''' <summary>
    ''' The first start of a time trigger after the given moment, within two years; DateTime.MaxValue for
    ''' none (a disabled or event trigger, or a schedule that ended).
    ''' </summary>
    Friend Shared Function NextRun(ByVal t As TASK_TRIGGER, ByVal after As DateTime) As DateTime
        If (t.rgFlags And 4) <> 0 OrElse t.TriggerType > 4 OrElse t.wBeginYear = 0 Then Return DateTime.MaxValue
        Dim begin As New DateTime(t.wBeginYear, t.wBeginMonth, t.wBeginDay)
        Dim last As DateTime = If((t.rgFlags And 1) <> 0, New DateTime(t.wEndYear, t.wEndMonth, t.wEndDay), DateTime.MaxValue.Date)
        Dim day As DateTime = If(after.Date > begin, after.Date, begin)
        For i As Integer = 0 To 731
            ' Each day yields one start only. The trigger's repetition settings (MinutesInterval,
            ' MinutesDuration), which make the real Task Scheduler run again within the day, are
            ' not considered.
            Dim start As DateTime = day.AddHours(t.wStartHour).AddMinutes(t.wStartMinute)
            If day > last Then Exit For
            If start > after AndAlso Matches(t, begin, day) Then Return start
            day = day.AddDays(1)
        Next
        Return DateTime.MaxValue
    End Function

    Private Shared Function Matches(ByVal t As TASK_TRIGGER, ByVal begin As DateTime, ByVal day As DateTime) As Boolean
        Dim dayBit As Integer = 1 << CInt(day.DayOfWeek)
        Select Case t.TriggerType
            Case 0 : Return day = begin
            Case 1 : Return CInt((day - begin).TotalDays) Mod Math.Max(1, CInt(t.Type.Daily.DaysInterval)) = 0
            Case 2
                Dim weeks As Integer = CInt((day.AddDays(-CInt(day.DayOfWeek)) - begin.AddDays(-CInt(begin.DayOfWeek))).TotalDays) \ 7
                Return (t.Type.Weekly.rgfDaysOfTheWeek And dayBit) <> 0 AndAlso weeks Mod Math.Max(1, CInt(t.Type.Weekly.WeeksInterval)) = 0
            Case 3
                Return (t.Type.MonthlyDate.rgfDays And (1 << (day.Day - 1))) <> 0 AndAlso (t.Type.MonthlyDate.rgfMonths And (1 << (day.Month - 1))) <> 0
            Case Else
                Dim week As Integer = If(day.AddDays(7).Month <> day.Month, 5, (day.Day - 1) \ 7 + 1)
                Dim whichWeek As Integer = t.Type.MonthlyDOW.wWhichWeek
                Return (t.Type.MonthlyDOW.rgfDaysOfTheWeek And dayBit) <> 0 AndAlso (t.Type.MonthlyDOW.rgfMonths And (1 << (day.Month - 1))) <> 0 AndAlso
                    (whichWeek = (day.Day - 1) \ 7 + 1 OrElse (whichWeek = 5 AndAlso week = 5))
        End Select
    End Function

End Class
