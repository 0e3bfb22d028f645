' Stand-in for the Windows shell's common file dialogs of Microsoft.WindowsAPICodePack.
' There is no Windows shell here: IsPlatformSupported is False, so callers use their own dialog.
Namespace Dialogs

    Public Enum CommonFileDialogResult
        None
        Ok
    End Enum

    Public Class ShellObject
        Public Property ParsingName As String
    End Class

    Public MustInherit Class CommonFileDialog
        Public Shared ReadOnly Property IsPlatformSupported As Boolean
            Get
                Return False
            End Get
        End Property

        Public Property InitialDirectory As String

        Public ReadOnly Property FileAsShellObject As ShellObject
            Get
                Throw New PlatformNotSupportedException("No Windows shell")
            End Get
        End Property

        Public Function ShowDialog() As CommonFileDialogResult
            Throw New PlatformNotSupportedException("No Windows shell")
        End Function
    End Class

    Public Class CommonOpenFileDialog
        Inherits CommonFileDialog
        Public Property IsFolderPicker As Boolean
    End Class

End Namespace
