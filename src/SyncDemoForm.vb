Imports System
Imports System.Threading
Imports System.Runtime.Remoting.Contexts

''' <summary>
''' Simple Synchronization Example
''' </summary>
Public Class SyncDemoForm

    Public Sub New()
        MyBase.New()

        InitializeComponent()

        'instantiate the class
        m_MyClass = New CounterClass()
        ' Shows the starting value, 0, before any thread runs.
        m_CounterLabel.Text = m_MyClass.Counter.ToString()
    End Sub

#Region "Main"
    ''' <summary>
    ''' The main entry point for the application.
    ''' </summary>
    <STAThread()> _
    Shared Sub Main()
        System.Windows.Forms.Application.Run(New SyncDemoForm)
    End Sub

#End Region

    Private Sub OnCreateThreads(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateThreads.Click
        Dim counterThread As Thread

        counterThread = New Thread(AddressOf IncrementCounter)

        ' Background threads end when the program ends, so the counter's endless loop needs no exit
        ' condition.
        counterThread.IsBackground = True
        counterThread.Start()

        'create new thread to update the label
        Dim labelThread As Thread
        labelThread = New Thread(AddressOf UpdateLabel)

        labelThread.IsBackground = True
        labelThread.Start()
    End Sub

    Protected Sub IncrementCounter()

        ' Raises the counter about three times a second. Each click starts another pair of
        ' threads.
        While (True)
            ' Holds the counter between the read and the write, so threads from other clicks lose no
            ' increment.
            SyncLock m_MyClass
                m_MyClass.Counter += 1
            End SyncLock
            System.Threading.Thread.Sleep(300)
        End While

    End Sub


    Protected Sub UpdateLabel()
        While (True)
            Try
                Invoke(New System.Windows.Forms.MethodInvoker(Sub() m_CounterLabel.Text = m_MyClass.Counter.ToString()))
            Catch ex As InvalidOperationException
                ' The form has closed before the program ended; there is no label left to show.
                Return
            End Try
            System.Threading.Thread.Sleep(300)
        End While

    End Sub
Protected m_MyClass As CounterClass

End Class
