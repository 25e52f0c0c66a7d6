' Stand-in for the host engine's timer library: a timer over a WinForms timer, so that its ticks
' come on the UI thread as they do in Outlook.
Namespace ElnetoTimers

    Public Class COutlookTimer

        Private WithEvents m_timer As New System.Windows.Forms.Timer()

        Public Event TimerTick()

        Public Property CallerSection As String
        Public Property CallerFriendlyName As String

        ''' <summary>
        ''' Milliseconds between ticks.
        ''' </summary>
        Public Property Interval As Integer
            Get
                Return m_timer.Interval
            End Get
            Set(value As Integer)
                m_timer.Interval = value
            End Set
        End Property

        Public Sub StartTimer()
            m_timer.Start()
        End Sub

        Public Sub StopTimer()
            m_timer.Stop()
        End Sub

        Private Sub m_timer_Tick(sender As Object, e As EventArgs) Handles m_timer.Tick
            RaiseEvent TimerTick()
        End Sub
    End Class

End Namespace
