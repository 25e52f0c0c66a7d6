' Stand-in for the Word object model: a document's window and the zoom it shows; a new document
' shows at 100 percent.
Namespace Microsoft.Office.Interop.Word

    Public Class Document
        Private ReadOnly m_windows As New List(Of Window) From {New Window()}

        ''' <summary>
        ''' The window at index, counted from 1.
        ''' </summary>
        Public ReadOnly Property Windows(ByVal index As Integer) As Window
            Get
                Return m_windows(index - 1)
            End Get
        End Property
    End Class

    Public Class Window
        Public ReadOnly Property View As New View()
    End Class

    Public Class View
        Public ReadOnly Property Zoom As New Zoom()
    End Class

    Public Class Zoom
        Public Property Percentage As Integer = 100
    End Class

End Namespace
