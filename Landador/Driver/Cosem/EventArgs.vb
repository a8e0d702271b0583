' Holds event-argument carriers for the results of read, write, set and action confirmations. Each
' one wraps the list given to its constructor and exposes that same list through Elements, so
' handlers see and can change the caller's instance.
Imports System.Collections.Generic

Namespace Driver.Cosem
    Friend Class ReadGetConEventArgs
        Inherits System.EventArgs

        ''' <summary>
        ''' The initializer list is replaced in the constructor, so Elements returns exactly the
        ''' list passed in, including Nothing if Nothing was passed.
        ''' </summary>
        Protected mElements As New List(Of GetDataResult)

        Public ReadOnly Property Elements() As List(Of GetDataResult)
            Get
                Return mElements
            End Get
        End Property

        Public Sub New(ByVal elements As List(Of GetDataResult))
            mElements = elements
        End Sub
    End Class

    Friend Class WriteConEventArgs
        Inherits System.EventArgs

        Protected mElements As New List(Of SingleWriteResponse)

        Public ReadOnly Property Elements() As List(Of SingleWriteResponse)
            Get
                Return mElements
            End Get
        End Property

        Public Sub New(ByVal elements As List(Of SingleWriteResponse))
            mElements = elements
        End Sub
    End Class

    Friend Class SetConEventArgs
        Inherits System.EventArgs

        ''' <summary>
        ''' There is no initializer here, but the constructor always assigns it, so it behaves the
        ''' same as the other classes.
        ''' </summary>
        Protected mElements As List(Of DataAccessResult)

        Public ReadOnly Property Elements() As List(Of DataAccessResult)
            Get
                Return mElements
            End Get
        End Property

        Public Sub New(ByVal elements As List(Of DataAccessResult))
            mElements = elements
        End Sub
    End Class

    Friend Class ActionConEventArgs
        Inherits System.EventArgs

        Protected mElements As New List(Of SingleActionResponse)

        Public ReadOnly Property Elements() As List(Of SingleActionResponse)
            Get
                Return mElements
            End Get
        End Property

        ''' <summary>
        ''' The list is stored by reference, not copied.
        ''' </summary>
        Public Sub New(ByVal elements As List(Of SingleActionResponse))
            mElements = elements
        End Sub
    End Class

End Namespace
