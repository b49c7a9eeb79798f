' Stores a counter as a decimal string in a synchronized context-bound object, and the Counter
' property converts it to and from an integer.
Imports System.Runtime.Remoting.Contexts

''' <summary>
''' Synchronized class demonstrates context awareness attributes
''' and synchronization properties
''' </summary>
<Synchronization()> _
Public Class CounterClass
    Inherits System.ContextBoundObject

    Public Sub New()
        ' Starting at "0" lets the getter parse a value before any set.
        m_CountingString = "0"
    End Sub

    Public Property Counter() As Integer

        Get
            Return Convert.ToInt32(m_CountingString)
        End Get

        Set(ByVal Value As Integer)
            m_CountingString = ""
            m_CountingString = Value.ToString()
        End Set

    End Property

    Protected m_CountingString As String

End Class
