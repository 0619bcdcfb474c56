' Stand-in for the host's document server library (DocServerLib.DocServer): the document server settings the
' host hands to its document manager (FDoc), read from the start program's settings
' (DocServerPath, DocServerTimeOut, DocServerVerifyPath, UseDocServer).
Imports System.Configuration

Namespace DocServerLib
    Public Class DocServer
        ''' <summary>Folder the documents are kept in when the server is used.</summary>
        Public Shared ReadOnly Property SettingDocServerPath As String
            Get
                Return Setting("DocServerPath", "")
            End Get
        End Property

        ''' <summary>Seconds to wait for the server.</summary>
        Public Shared ReadOnly Property SettingDocServerTimeOut As Integer
            Get
                Return CInt(Setting("DocServerTimeOut", "30"))
            End Get
        End Property

        ''' <summary>A path that exists only while the server is reachable ("" = no check).</summary>
        Public Shared ReadOnly Property SettingDocServerVerifyPath As String
            Get
                Return Setting("DocServerVerifyPath", "")
            End Get
        End Property

        ''' <summary>True: documents are files under SettingDocServerPath; False: they are kept in the database.</summary>
        Public Shared ReadOnly Property SettingUseDocServer As Boolean
            Get
                Return CBool(Setting("UseDocServer", "False"))
            End Get
        End Property

        Private Shared Function Setting(ByVal key As String, ByVal defaultValue As String) As String
            Dim value As String = ConfigurationManager.AppSettings(key)
            Return If(String.IsNullOrEmpty(value), defaultValue, value)
        End Function
    End Class
End Namespace
