' Three IParser validators. Parse says whether an entry is accepted, ErrorText gives the message
' to show when it is not, and AllowNull reports whether an empty entry may pass. The pattern
' checks use the VB Like operator.
Option Explicit On

Imports TORTERIO.Parsers

Public Class LiegIdParser
  Implements IParser
  Dim m_ErrorText As String
  Private m_AllowNull As Boolean


  Public ReadOnly Property ErrorText As String Implements IParser.ErrorText
    Get
      Return m_ErrorText
    End Get
  End Property
  Public Function Parse(val As Object) As Boolean Implements IParser.Parse
    Try
      ' Like "######" accepts exactly six digits, so "123456" passes while "12345" and "1234567"
      ' fail. A Nothing value throws in ToString and ends as False.
      If val.ToString Like "######" Then
        Return True
      End If
      Return False
    Catch ex As Exception
      Return False
    End Try
  End Function

  Public Sub New(ByVal ErrText As String)
    m_ErrorText = ErrText

  End Sub
  ''' <summary>
  ''' Eintragswert nicht null
  ''' </summary>
  Public ReadOnly Property AllowNull As Boolean Implements IParser.AllowNull
    Get
      ' No code in this class sets m_AllowNull, so this is always False.
      Return m_AllowNull
    End Get
  End Property
End Class

Public Class NullValueParser
  Implements IParser
  Private m_ErrorText As String
  Private m_AllowNull As Boolean
  Public ReadOnly Property ErrorText As String Implements IParser.ErrorText
    Get
      ' The message is fixed, and this class has no constructor, so its AllowNull also stays
      ' False.
      Return "Wert darf nicht leer sein!"
    End Get
  End Property

  Public Function Parse(val As Object) As Boolean Implements IParser.Parse
    Try
      If val Is Nothing OrElse val.ToString = String.Empty Then
        Return False
      End If
      Return True
    Catch ex As Exception
      Return False
    End Try
  End Function
  ''' <summary>
  ''' Eintragswert nicht null
  ''' </summary>
  Public ReadOnly Property AllowNull As Boolean Implements IParser.AllowNull
    Get
      Return m_AllowNull
    End Get
  End Property
End Class

Public Class CustomFormatParser
  Implements IParser
  Private m_ErrorText As String
  Private m_AllowNull As Boolean
  Private m_Format As String
  Public ReadOnly Property ErrorText As String Implements IParser.ErrorText
    Get
      Return m_ErrorText
    End Get
  End Property

  Public Function Parse(val As Object) As Boolean Implements IParser.Parse
    Try
      ' A missing or empty value passes only with AllowNull.
      If val Is Nothing OrElse val.ToString = String.Empty Then
        Return AllowNull
      End If
      ' Each "?" matches one character and each "#" one digit. With m_Format "??-###", "AB-123"
      ' passes and "AB-12" fails.
      Return val.ToString Like m_Format
    Catch ex As Exception
      Return False
    End Try
  End Function

  Public Sub New(ByVal ErrText As String, ByVal Format As String, ByVal AllowNull As Boolean)
    m_ErrorText = ErrText
    m_Format = Format
    m_AllowNull = AllowNull
  End Sub
  ''' <summary>
  ''' Eintragswert nicht null
  ''' </summary>
  Public ReadOnly Property AllowNull As Boolean Implements IParser.AllowNull
    Get
      Return m_AllowNull
    End Get
  End Property
End Class
