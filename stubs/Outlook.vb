' Stand-in for the Outlook object model: the members the module calls, and what the stand-in
' host needs to open folders, select items and open item windows.
Namespace Microsoft.Office.Interop.Outlook

    Public Enum OlItemType
        olMailItem = 0
        olAppointmentItem = 1
        olContactItem = 2
        olTaskItem = 3
        olJournalItem = 4
        olNoteItem = 5
        olPostItem = 6
    End Enum

    Public Class Application
        Public Sub New(ByVal version As String)
            Me.Version = version
        End Sub

        Public ReadOnly Property Version As String
        Public Property ActiveExplorer As Explorer
        Public Property ActiveInspector As Inspector
    End Class

    Public Class Folder
        Public Sub New(ByVal itemType As OlItemType)
            DefaultItemType = itemType
        End Sub

        Public ReadOnly Property DefaultItemType As OlItemType
    End Class

    Public Class Explorer
        Private m_selection As New Selection(0)

        Public Event SelectionChange()

        Public Sub New(ByVal folder As Folder)
            CurrentFolder = folder
            ' Mail and post folders show the selected item in a Word editor in the reading pane.
            If folder.DefaultItemType = OlItemType.olMailItem OrElse folder.DefaultItemType = OlItemType.olPostItem Then
                ReadingPaneDocument = New Word.Document()
            End If
        End Sub

        Public ReadOnly Property CurrentFolder As Folder

        ''' <summary>
        ''' The Word document that the reading pane shows, Nothing where it shows none.
        ''' </summary>
        Public ReadOnly Property ReadingPaneDocument As Word.Document

        Public ReadOnly Property Selection As Selection
            Get
                Return m_selection
            End Get
        End Property

        ''' <summary>
        ''' Selects count items of the folder, as the user does.
        ''' </summary>
        Public Sub SelectItems(ByVal count As Integer)
            m_selection = New Selection(count)
            RaiseEvent SelectionChange()
        End Sub
    End Class

    Public Class Selection
        Private ReadOnly m_items As New List(Of Object)

        Friend Sub New(ByVal count As Integer)
            For i As Integer = 1 To count
                m_items.Add(New Object())
            Next
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return m_items.Count
            End Get
        End Property

        ''' <summary>
        ''' The item at index, counted from 1.
        ''' </summary>
        Public Function Item(ByVal index As Integer) As Object
            Return m_items(index - 1)
        End Function
    End Class

    Public Class Inspector
        Public ReadOnly Property WordEditor As New Word.Document()
    End Class

End Namespace
