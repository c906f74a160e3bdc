Namespace Infrastructure.Interface

    ''' <summary>Event data of one value; subscribers may write an answer back into Data.</summary>
    Public Class EventArgs(Of TData)
        Inherits System.EventArgs

        Public Sub New()
        End Sub

        Public Sub New(data As TData)
            Me.Data = data
        End Sub

        Public Property Data As TData
    End Class

    ''' <summary>Event data of two values; subscribers may write an answer back into Second.</summary>
    Public Class EventArgs(Of TFirst, TSecond)
        Inherits System.EventArgs

        Public Sub New(first As TFirst, second As TSecond)
            Me.First = first
            Me.Second = second
        End Sub

        Public ReadOnly Property First As TFirst
        Public Property Second As TSecond
    End Class

    Public Class EventArgs(Of TFirst, TSecond, TThird)
        Inherits System.EventArgs

        Public Sub New(first As TFirst, second As TSecond, third As TThird)
            Me.First = first
            Me.Second = second
            Me.Third = third
        End Sub

        Public ReadOnly Property First As TFirst
        Public ReadOnly Property Second As TSecond
        Public ReadOnly Property Third As TThird
    End Class

End Namespace
