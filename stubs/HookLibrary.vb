' Stand-in for the host engine's keyboard hook library: the hotkey type alone.
Namespace HookLibrary

    Public Class KeyStroke
    End Class

End Namespace
