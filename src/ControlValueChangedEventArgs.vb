' Event data that carries a control's previous and new value as strings, set once through the
' constructor and read-only afterwards.
Imports System.ComponentModel

Public Class ControlValueChangedEventArgs
    Inherits EventArgs

    Private m_OldValue As String
    Private m_NewValue As String

    Public ReadOnly Property NewValue() As String
        Get
            Return m_NewValue
        End Get
    End Property

    Public ReadOnly Property OldValue() As String
        Get
            Return m_OldValue
        End Get
    End Property

    ''' <summary>
    ''' Leaves both values unset, so each property then returns Nothing.
    ''' </summary>
    Public Sub New()

    End Sub

    Public Sub New(ByVal OldValue As String, ByVal NewValue As String)
        m_OldValue = OldValue
        m_NewValue = NewValue

    End Sub

End Class
