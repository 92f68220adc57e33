Imports rentelin.framework.TaskScheduler

''' <summary>
''' melbedor tasks [list | add NAME PROGRAM ARGUMENTS once|daily|weekly HH:MM | show NAME | run NAME | remove NAME]:
''' the scheduled tasks of the main application through rentelin.framework.TaskScheduler.
''' </summary>
Module TasksCommand

    Function Run(ByVal args() As String) As Integer
        ' When no arguments are given, the command lists the tasks.
        Dim action As String = If(args.Length > 0, args(0).ToLowerInvariant(), "list")
        ' The Using block disposes the collection once the action is done, including on an early
        ' Return Usage().
        Using tasks As New TaskCollection()
            Select Case action
                Case "list"
                    For i As Integer = 0 To tasks.Count - 1
                        Console.WriteLine(tasks(i))
                    Next
                Case "add"
                    ' The check needs six arguments: "add", NAME, PROGRAM, ARGUMENTS, the trigger
                    ' type and the time.
                    If args.Length < 6 Then Return Usage()
                    Using task As Task = tasks.Add(args(1), args(2), args(3))
                        Dim trigger As Trigger = task.Triggers.Add()
                        ' The trigger type is parsed ignoring case, so "daily" matches Daily; a
                        ' name not in Trigger.Types makes Enum.Parse throw ArgumentException.
                        trigger.TriggerType = CType([Enum].Parse(GetType(Trigger.Types), args(4), True), Trigger.Types)
                        trigger.BeginDay = Today
                        ' Date.Parse reads "HH:MM" in the current culture and fills in today's
                        ' date.
                        trigger.StartTime = Date.Parse(args(5))
                        ' The daily and weekly intervals are set to 1, so a daily trigger fires
                        ' every day and a weekly one every week.
                        If trigger.TriggerType = Trigger.Types.Daily Then trigger.DaysInterval = 1
                        If trigger.TriggerType = Trigger.Types.Weekly Then
                            trigger.WeeksInterval = 1
                            ' The weekday bit is 1 shifted by today's DayOfWeek number: Sunday (0)
                            ' gives 1 and Wednesday (3) gives 8, so a weekly task repeats on the
                            ' weekday it was added.
                            trigger.DayOfTheWeek = CType(1 << Today.DayOfWeek, Trigger.Days)
                        End If
                        ' The task is saved before Show prints it, so Show prints the task as
                        ' saved.
                        task.Save()
                        Show(task)
                    End Using
                Case "show"
                    Using task As Task = tasks.Item(args(1))
                        Show(task)
                    End Using
                Case "run"
                    Using task As Task = tasks.Item(args(1))
                        task.Run()
                        Console.WriteLine("started " & task.ApplicationName)
                    End Using
                Case "remove"
                    tasks.Remove(args(1))
                    Console.WriteLine("removed " & args(1))
                Case Else
                    Return Usage()
            End Select
        End Using
        Return 0
    End Function

    Private Sub Show(ByVal task As Task)
        ' NextRunTime is printed as yyyy-MM-dd HH:mm, e.g. "2024-01-31 07:30" for that time.
        Console.WriteLine("{0}: {1} {2} ({3}), next run {4:yyyy-MM-dd HH:mm}", task.Name, task.ApplicationName, task.CommandLine, task.State, task.NextRunTime)
        For Each trigger As Trigger In task.Triggers
            Console.WriteLine("  " & trigger.Text)
        Next
    End Sub

    ''' <summary>
    ''' Usage returns 1, which the Run paths return as the exit code, so a wrong call ends with 1.
    ''' </summary>
    Private Function Usage() As Integer
        Console.WriteLine("usage: melbedor tasks [list | add NAME PROGRAM ARGUMENTS once|daily|weekly HH:MM | show NAME | run NAME | remove NAME]")
        Return 1
    End Function

End Module
