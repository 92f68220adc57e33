Imports rentelin.framework.TaskScheduler
Imports Xunit

' Runs with LD_LIBRARY_PATH at stubs/ComShim's output (see README), which brings the scheduler stand-in.
Public Class TaskSchedulerTests
    Implements IDisposable

    ''' <summary>
    ''' Every test instance gets its own folder under the temp directory, so no test sees the tasks
    ''' saved by another. The "N" format writes the Guid as 32 hex digits without dashes.
    ''' </summary>
    Private ReadOnly m_Folder As String = IO.Path.Combine(IO.Path.GetTempPath(), "tasks-" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        ' The variable is set in the constructor, so it is in place before any TaskCollection a
        ' test opens. Environment variables are process-wide, so the folder applies to the whole
        ' process and not only to this instance.
        Environment.SetEnvironmentVariable("TASKSCHEDULER_FOLDER", m_Folder)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The recursive delete removes the folder together with every task file the test left in
        ' it.
        IO.Directory.Delete(m_Folder, True)
    End Sub

    <Fact>
    Public Sub AddTaskWithDailyAndWeeklyTrigger_ReadsBackAfterSave()
        ' The first collection only writes. The second Using block opens a new collection, so its
        ' assertions read what Save stored and not objects still held in memory.
        Using tasks As New TaskCollection()
            Using task As Task = tasks.Add("Backup", "/bin/true", "--all")
                Dim daily As Trigger = task.Triggers.Add()
                daily.TriggerType = Trigger.Types.Daily
                daily.DaysInterval = 2
                daily.StartTime = #8:30:00 AM#
                daily.Update()
                ' The weekly trigger gets no Update call, yet its days are read back after the
                ' reload. So task.Save alone carries trigger settings into storage.
                Dim weekly As Trigger = task.Triggers.Add()
                weekly.TriggerType = Trigger.Types.Weekly
                weekly.WeeksInterval = 1
                ' Days is a set of flags; Or merges Monday and Friday into one value, and the
                ' read-back compares that same combined value.
                weekly.DayOfTheWeek = Trigger.Days.Monday Or Trigger.Days.Friday
                task.Save()
            End Using
        End Using

        Using tasks As New TaskCollection()
            ' Enumerating the collection yields the task names as strings. A single "Backup" shows
            ' that the first block stored exactly one task.
            Assert.Equal(New String() {"Backup"}, tasks.Cast(Of String)().ToArray())
            Using task As Task = tasks.Item("Backup")
                Assert.Equal("/bin/true", task.ApplicationName)
                Assert.Equal("--all", task.CommandLine)
                Dim triggers = task.Triggers
                Assert.Equal(2, triggers.Count)
                Assert.Equal(2, triggers(0).DaysInterval)
                ' The date literal holds only a time of day, so the comparison checks that the
                ' start time survives a save and reload unchanged.
                Assert.Equal(#8:30:00 AM#, triggers(0).StartTime)
                Assert.Equal(Trigger.Days.Monday Or Trigger.Days.Friday, triggers(1).DayOfTheWeek)
                Assert.True(task.NextRunTime > Now)
                ' Removing index 0 drops the daily trigger. After Save, index 0 is the weekly one,
                ' which the next assertion checks through a fresh Triggers read.
                triggers.Remove(0)
                task.Save()
                Assert.Equal(Trigger.Days.Monday Or Trigger.Days.Friday, task.Triggers(0).DayOfTheWeek)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub ChangeTrigger_SavedThroughTheTask_AndUnfitPropertyThrows()
        Using tasks As New TaskCollection()
            ' Add is given only a name here; the task is saved with one trigger left at its
            ' defaults.
            Using task As Task = tasks.Add("Report")
                task.Triggers.Add()
                task.Save()
            End Using
            Using task As Task = tasks.Item("Report")
                Dim trigger As Trigger = task.Triggers(0)
                ' The trigger is taken from a reopened task and changed. It is then stored through
                ' task.Save instead of trigger.Update, and the third block confirms this after
                ' reopening.
                trigger.TriggerType = Trigger.Types.MonthlyDate
                trigger.Day = 5
                trigger.Month = Trigger.Months.January
                task.Save()
                ' Once the type is MonthlyDate, reading the weekly-only WeeksInterval throws. The
                ' lambda lets Assert.Throws evaluate the property read itself.
                Assert.Throws(Of InvalidTriggerOperationException)(Function() trigger.WeeksInterval)
            End Using
            Using task As Task = tasks.Item("Report")
                Assert.Equal(Trigger.Types.MonthlyDate, task.Triggers(0).TriggerType)
                ' 5S is a Short literal, so the expected value has the same type as Day.
                Assert.Equal(5S, task.Triggers(0).Day)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub RemoveTask_DeletesItsJob()
        Using tasks As New TaskCollection()
            ' The Task that Add returns is disposed at once. Only its entry in the collection
            ' matters to this test.
            tasks.Add("Old").Dispose()
            tasks.Remove("Old")
            Assert.Equal(0, tasks.Count)
            ' Refresh reloads from the folder. The second count of 0 therefore shows that the
            ' removal reached storage and not just the in-memory list.
            tasks.Refresh()
            Assert.Equal(0, tasks.Count)
            ' Looking up a name that no longer exists surfaces as FileNotFoundException.
            Assert.Throws(Of IO.FileNotFoundException)(Function() tasks.Item("Old"))
        End Using
    End Sub

End Class
