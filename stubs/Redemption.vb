' Stand-in for the Outlook library that reaches an explorer's reading pane and its Word editor.

Namespace Redemption

    <Runtime.InteropServices.ProgId("SSOutlook.SSSafeExplorer")>
    Public Class SafeExplorer
        Public Property Item As Explorer

        Public ReadOnly Property ReadingPane As ReadingPane
            Get
                Return New ReadingPane(Item)
            End Get
        End Property
    End Class

    Public Class ReadingPane
        Private ReadOnly m_explorer As Explorer

        Friend Sub New(ByVal explorer As Explorer)
            m_explorer = explorer
        End Sub

        ''' <summary>
        ''' The Word document that the explorer's reading pane shows, Nothing where it shows none.
        ''' </summary>
        Public ReadOnly Property WordEditor As Microsoft.Office.Interop.Word.Document
            Get
                Return m_explorer.ReadingPaneDocument
            End Get
        End Property
    End Class

End Namespace
