Imports System.Drawing
Imports System.Threading
Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Exercises a Windows Forms demo whose button starts threads that raise a shared counter and show
''' it in a red label. The tests check the form's initial text and controls, then confirm that the
''' label keeps climbing after a click. They also start many increments at the same instant and
''' count them afterwards, and they run the label-update body after the form has closed. A nested
''' subclass of the form exposes its thread bodies so they can be called directly. A separate test
''' hammers a standalone counter object from four threads.
''' </summary>
Public Class SyncDemoTests

    <Fact>
    Public Sub StartShowsTitleButtonAndCounterAtZero()
        Using form As New SyncDemoForm()
            Assert.Equal("Sync Demo", form.Text)
            Assert.Equal("Create Threads", form.Controls("CreateThreads").Text)
            Dim label As Control = form.Controls("m_CounterLabel")
            Assert.Equal("0", label.Text)
            Assert.Equal(Color.Red, label.ForeColor)
        End Using
    End Sub

    <Fact>
    Public Sub CreateThreadsMakesTheLabelCountUp()
        ' The form stays open: its background threads run until the test process ends.
        Dim form As New SyncDemoForm()
        form.Show()
        CType(form.Controls("CreateThreads"), Button).PerformClick()
        Dim label As Control = form.Controls("m_CounterLabel")
        Dim first As Integer = WaitForLabelAbove(label, 0)
        ' The second wait only passes if the label rises past its first reading, so updates must
        ' keep coming rather than happen once.
        WaitForLabelAbove(label, first)
    End Sub

    <Fact>
    Public Sub CounterThreadsStartedTogetherLoseNoIncrement()
        ' Lost increments show up only now and then, so repeating the rounds raises the chance of
        ' catching one.
        For round As Integer = 1 To 3
            Using form As New ThreadBodies()
                Assert.Equal(50, form.RaiseAtOnce(50))
            End Using
        Next
    End Sub

    <Fact>
    Public Sub LabelThreadEndsQuietlyOnceTheFormHasClosed()
        Dim form As New ThreadBodies()
        form.Show()
        form.Close()
        form.RunUpdateLabel()
    End Sub

    ' Runs the thread bodies that the Create Threads button starts.
    Private Class ThreadBodies
        Inherits SyncDemoForm

        Public Function RaiseAtOnce(threads As Integer) As Integer
            ' Every worker blocks in SignalAndWait until all `threads` participants arrive, so all
            ' the increments are released together.
            Dim start As New Barrier(threads)
            For i As Integer = 1 To threads
                Dim worker As New Thread(Sub()
                                             start.SignalAndWait()
                                             IncrementCounter()
                                         End Sub)
                ' Background threads cannot keep the test process alive.
                worker.IsBackground = True
                worker.Start()
            Next
            ' Each thread has raised the counter once; the next raise comes 300 ms after that.
            Thread.Sleep(200)
            Return m_MyClass.Counter
        End Function

        Public Sub RunUpdateLabel()
            UpdateLabel()
        End Sub
    End Class

    Private Shared Function WaitForLabelAbove(label As Control, value As Integer) As Integer
        Dim deadline As DateTime = DateTime.Now.AddSeconds(10)
        ' For example, with value 0 and the label at "3", the loop ends and returns 3.
        While Integer.Parse(label.Text) <= value
            Assert.True(DateTime.Now < deadline, "the label stayed at " & label.Text)
            ' DoEvents pumps the UI message queue, so updates posted to the form's thread take
            ' effect while this loop is polling.
            Application.DoEvents()
            Thread.Sleep(20)
        End While
        Return Integer.Parse(label.Text)
    End Function

    <Fact>
    Public Sub CounterReadsNoHalfWrittenValueAcrossThreads()
        Dim counter As New CounterClass()
        Dim failures As New List(Of Exception)
        Dim threads As New List(Of Thread)
        For t As Integer = 1 To 4
            Dim worker As New Thread(
                Sub()
                    Try
                        For i As Integer = 1 To 2000
                            ' `+= 1` reads and then writes, so increments may interleave; the test
                            ' checks only that no exception escapes, not that the total is 8000.
                            counter.Counter += 1
                        Next
                    Catch ex As Exception
                        ' List(Of T) is not safe for concurrent Add.
                        SyncLock failures
                            failures.Add(ex)
                        End SyncLock
                    End Try
                End Sub)
            threads.Add(worker)
            worker.Start()
        Next
        ' Joining every worker first means `failures` is complete before it is checked.
        threads.ForEach(Sub(worker) worker.Join())
        Assert.Empty(failures)
        counter.Counter = 42
        Assert.Equal(42, counter.Counter)
    End Sub

End Class
