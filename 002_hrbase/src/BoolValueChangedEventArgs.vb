''' <summary>
''' Carries a row index and a Boolean value to event handlers, with a cancel flag a handler can set
''' to veto the change. The flag starts from the constructor's cancel argument and is kept in its
''' own field, read and written through the cancel property. Row is settable, while BoolValue is
''' fixed at construction.
''' </summary>
Public Class BoolValueChangedEventArgs
    Inherits EventArgs
    Private rowVal As Integer
    Private mboolVal As Boolean
    Private mcancel As Boolean
    Public Sub New(ByVal row As Integer, ByVal val As Boolean, ByRef cancel As Boolean)
        rowVal = row
        mboolVal = val
        mcancel = cancel
    End Sub

    Public Property Row() As Integer
        Get
            Return Me.rowVal
        End Get
        Set(ByVal Value As Integer)
            rowVal = Value
        End Set
    End Property
    Public Property cancel() As Boolean
        Get
            Return mcancel
        End Get
        Set(ByVal Value As Boolean)
            mcancel = Value
        End Set
    End Property
    Public ReadOnly Property BoolValue() As Boolean
        Get
            Return mboolVal
        End Get
    End Property
End Class
