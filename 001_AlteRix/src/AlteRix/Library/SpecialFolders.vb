Namespace AlteRix.Library
    ''' <summary>
    ''' The folder names the callers use. The paths are set by Init in the other part of this class,
    ''' AlteRix/Library/SpecialFolders.Paths.vb, and are Nothing before it runs.
    ''' </summary>
    Partial Public Class SpecialFolders

        Public Shared ReadOnly Property ApplicationData As String
            Get
                Return AppData
            End Get
        End Property

        Public Shared ReadOnly Property CommonApplicationData As String
            Get
                Return CommonAppData
            End Get
        End Property

        Public Shared ReadOnly Property StartMenuPrograms As String
            Get
                Return Programs
            End Get
        End Property

        Public Shared ReadOnly Property CommonStartMenuPrograms As String
            Get
                Return CommonPrograms
            End Get
        End Property

        Public Shared ReadOnly Property ProgramFiles86 As String
            Get
                Return ProgramFilesX86
            End Get
        End Property

        Public Shared ReadOnly Property WindowsSystem As String
            Get
                Return SystemFolder
            End Get
        End Property

        ''' <summary>
        ''' ClickOnce applications are installed below the local Apps folder.
        ''' </summary>
        Public Shared ReadOnly Property ClickOnceAppData As String
            Get
                Return LocalApps
            End Get
        End Property

    End Class
End Namespace
