' Converts values between their stored form and the text the forms show: numbers, compact
' date-time strings and currency amounts. It also finds an item's picture in the configured image
' folder. Parse errors inside the Try blocks give "0", "", DBNull or Nothing instead of an
' exception. ImageFromInventarNr gets its file from ImagePathFromInventarNr.
Option Explicit On

Module M_Shared
  Public Function NumberFromDB(ByVal Number As String, ByVal NFormat As String) As String
    Dim tNumber As String = Number.Trim

    If tNumber <> String.Empty Then
      Try
        ' Val reads only the leading number and always takes "." as the decimal sign, so "3,5"
        ' gives 3 and "12abc" gives 12. Format then applies NFormat.
        Return Format(Val(Number), NFormat)
      Catch ex As Exception
        Return CStr(0)
      End Try
    End If
    Return CStr(0)

  End Function

  Public Function NumberToDB(ByVal number As String) As Object
    Try
      ' VB compares Nothing as equal to String.Empty, so Nothing also gives DBNull. Text that CDbl
      ' cannot read ends in the handler as DBNull too.
      If number <> String.Empty Then
        Return CDbl(number)
      Else
        Return DBNull.Value
      End If
    Catch ex As Exception
      Return DBNull.Value
    End Try
  End Function

  Public Function DateFromDB(ByVal ndate As String, ByVal NFormat As String) As String
    ndate = ndate.Replace(Chr(13) & Chr(10), "")
    If ndate <> String.Empty Then
      Try
        ' Expects the digits as year(4) month(2) day(2) hour(2) minute(2) and makes them
        ' "yyyy.MM.dd HH:mm" for CDate. A string too short for the inserts, or one CDate cannot
        ' read, yields "".
        Dim ts As String = ndate.Insert(4, ".")
        ts = ts.Insert(7, ".")
        ts = ts.Insert(10, " ")
        ts = ts.Insert(13, ":")
        Dim tDate As Date = CDate(ts)
        Return tDate.ToString(NFormat)
      Catch ex As Exception
        Return ""
      End Try
    End If
    Return ""


  End Function


  Public Function DateToDB(ByVal ndate As String, ByVal nformat As String) As String

    Try
      If ndate = String.Empty Then
        Return String.Empty
      End If
      Dim tDate As Date = CDate(ndate)
      Return Format(tDate, nformat)

    Catch ex As Exception
      Return ndate
    End Try

  End Function


  Public Function CurrencyFromDB(ByVal Number As Object, ByVal NumFormat As Globalization.NumberFormatInfo) As String
    Try
      If IsDBNull(Number) Then
        Return CStr(0)
      End If
      Dim num As Double = CDbl(Number)

      Dim tFormat As Globalization.NumberFormatInfo = DirectCast(NumFormat.Clone, Globalization.NumberFormatInfo)
      tFormat.CurrencySymbol = ""
      ' With "." as both separators and two currency digits, 1234.5 formats as "1.234,50". It then
      ' loses its "." and becomes "1234.50", with no group separator and "." as the decimal sign.
      If tFormat.NumberDecimalSeparator = tFormat.CurrencyGroupSeparator Then
        tFormat.CurrencyDecimalSeparator = ","
        Dim tstr = num.ToString("c", tFormat)
        ' FixFor FoxPro Import
        tstr = tstr.Replace(".", "").Replace(",", ".")
        Return tstr
      End If


      Return num.ToString("c", tFormat)

    Catch ex As Exception


      Return CStr(0)
    End Try
  End Function


  Public Function ImageFromInventarNr(ByVal InvNr As String) As Image
    Try

      Dim fName As String = ImagePathFromInventarNr(InvNr)
      ' A Nothing path from ImagePathFromInventarNr also fails this test, since VB compares
      ' Nothing as equal to "".
      If fName <> String.Empty Then
        Dim tImg As Image
        ' Any read or decode error returns Nothing via the handler. The image reads from a copy
        ' in memory, which stays open with it; the file itself is closed.
        Using fStream As New IO.FileStream(fName, IO.FileMode.Open, IO.FileAccess.Read)
          Dim mStream As New IO.MemoryStream()
          fStream.CopyTo(mStream)
          ' CopyTo leaves the position at the end; without the reset, Image.FromStream would find
          ' no data and fail.
          mStream.Position = 0
          tImg = Image.FromStream(mStream)
        End Using
        Return tImg
      End If
      Return Nothing
    Catch ex As Exception
      Return Nothing
    End Try

  End Function

  Public Function ImagePathFromInventarNr(ByVal InvNr As String) As String
    Try

      Dim fPath As String = ISH.PropertyService.Get("RKVView.Kunstmanagement.ImagePath", "")
      If System.IO.Directory.Exists(fPath) Then
        Dim tpath As String = System.IO.Path.Combine(fPath, InvNr)
        Dim tpathList As New List(Of String)
        tpathList.Add(tpath & ".jpg")
        tpathList.Add(tpath & ".bmp")
        tpathList.Add(tpath & ".gif")
        tpathList.Add(tpath & ".png")

        ' Check for all possible Fileextensions
        For Each tpath In tpathList
          ' Extensions are tried as jpg, bmp, gif, png, so when several files exist the .jpg one
          ' is returned.
          If System.IO.File.Exists(tpath) Then
            ' return the first occurence
            Return tpath
          End If
        Next
      End If
    Catch ex As Exception

    End Try
    Return Nothing
  End Function
End Module
