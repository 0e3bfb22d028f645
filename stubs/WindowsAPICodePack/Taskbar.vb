' Stand-in for the Windows taskbar progress of Microsoft.WindowsAPICodePack.
' There is no Windows taskbar here: IsPlatformSupported is False, so callers skip it.
Namespace Taskbar

    Public Enum TaskbarProgressBarState
        NoProgress
    End Enum

    Public Class TaskbarManager
        Public Shared ReadOnly Property IsPlatformSupported As Boolean
            Get
                Return False
            End Get
        End Property

        Public Shared ReadOnly Property Instance As New TaskbarManager

        Public Sub SetProgressValue(currentValue As Integer, maximumValue As Integer)
            Throw New PlatformNotSupportedException("No Windows taskbar")
        End Sub

        Public Sub SetProgressState(state As TaskbarProgressBarState)
            Throw New PlatformNotSupportedException("No Windows taskbar")
        End Sub
    End Class

End Namespace
