Option Explicit On

Imports TORTERIO.BLL
Imports TORTERIO.Parsers
Imports TORTERIO.PlugInLib
Imports TORTERIO.XMLStructure
Imports System.Data.Common

Partial Public Class UwmMain
    Inherits ISH.PlugInLib.AbstractPlugInUC

    ''' <summary>
    ''' Verdoppelt Hochkommas, damit ein Wert sicher in einem SQL-Text steht.
    ''' </summary>
    Private Shared Function SqlText(ByVal value As String) As String
        ' Nothing passes through unchanged.
        If value Is Nothing Then Return value
        Return value.Replace("'", "''")
    End Function

    ''' <summary>
    '''ändert bei allen Inventarnummern einer Liegenschaft die Personenzuordnung- es wird dieselbe wie bei kamis verwendet.
    ''' In kamis ist eine virtuelle Anlage/ person: Kategorie FMS*Person,Liegenschaft, Bauwerk, Raum usw.
    ''' existiert so eine Kategorie dann wird diese Person als Bearbeiter verwendet für die Anlagen die der selben Liegenschaft zugeordnet sind
    ''' Das gleiche gilt für die Verantwortlichen.
    ''' In dieser Methode wird aus der virtuellen Person (Inventarnummer) zuerst die Personallistet, dann pro Personenkategorie wird die Einträge der Personenliste durchsucht ( ob eine Kategorie mit Bauwerk, Liegenscahft, Raum existiert
    ''' wenn ja, dann wird dieser Wert als Bearbeiter eingetragen und nicht der vom virtuellen Kamis-Person
    ''' </summary>
    Private Sub UpdateDerPersonenZuEinerLiegenschaft()
        Try
            ' Throws when no catalog is selected. The handler reports it and nothing is changed.
            Dim catID As Integer = CInt(cmbKataloge.ComboBox.SelectedValue)

            Dim ds As TORTERIODataSource = m_datasource
            Dim rkvid As String = ""
            Dim ObjID As String = ""
            Dim liegid As String = ""
            Dim strLiegID As String = ""

            For Each row As DataGridViewRow In dgInv.Rows
                ' An unset checkbox cell compares equal to 0, so untouched rows are skipped.
                If row.Cells("colSelected").Value <> 0 Then
                    ' A number shorter than six characters is taken whole.
                    rkvid = Strings.Left(row.Cells(colInventarnr.Name).Value.ToString, 6)
                    If row.Cells(colInventarnr.Name).Value.ToString.Length > 6 Then
                        ' The number is read as six characters, one separator and three more, e.g.
                        ' "123456-001" gives rkvid "123456" and ObjID "001". A length of 7 to 9
                        ' throws here and ends the whole run.
                        ObjID = row.Cells(colInventarnr.Name).Value.ToString.Substring(7, 3)
                    Else
                        ObjID = ""
                    End If
                    liegid = CStr(row.Cells(colAnlage.Name).Value)
                    ' Without an object this becomes "123456-". The TrimEnd("-"c) in the updates
                    ' turns it back into "123456".
                    strLiegID = rkvid & "-" & ObjID
                    Dim lstcmd As New List(Of DbParameter)
                    lstcmd.Add(m_datasource.GetNewParameter("@rkvid", rkvid))
                    lstcmd.Add(m_datasource.GetNewParameter("@catalogid", catID))
                    Dim dtb = m_datasource.ExcecuteProcedureQuery("dbo.spGetUmweltAnlagenItems", lstcmd.ToArray)
                    Dim Items As String = ""
                    For Each r As DataRow In dtb.Rows
                        Items &= r("itemid") & ","
                    Next


                    ' Builds the IN list, e.g. item ids 12 and 15 give "12,15".
                    Items = Items.TrimEnd(","c)

                    Dim strsql = "select * from t_umw_items where berid =130 and   CatalogID=" & catID & " and (liegid like '%" & SqlText(rkvid) & "%' or liegid like '%" & SqlText(rkvid) & "-" & SqlText(ObjID) & "%' or objekttyp like '%" & SqlText(liegid) & "%')" & vbCrLf
                    ' Without this check an empty list would produce "in ()", which is not valid
                    ' SQL.
                    If Items <> String.Empty Then
                        ' UNION drops rows found by both parts. The status filter applies only to
                        ' this second part.
                        strsql &= "union select * from t_umw_items where autoid in (" & Items & ")  and (status is null or status <> 'del')"
                    End If

                    Dim dt = ds.RunQuery(strsql)


                    For Each dr As DataRow In dt.Rows
                        Dim verantwortliche As String = ""
                        Dim bearbeiter As String = ""
                        If dr("nr") = 152 Then Dim er As String = ""

                        Dim strarr() As String = dr("verantwortung").ToString.Split(";")
                        For Each item As String In strarr
                            If item <> String.Empty Then
                                strsql = "Select * From t_fms_person where pnr='" & SqlText(item.ToString.Replace(";", "")) & "'"
                                Dim ptb = m_datasource.RunQuery(strsql)
                                ' Entries not found as persons are kept unchanged.
                                If ptb.Rows.Count > 0 Then
                                    Dim strSQl1 As String = ""
                                    Dim dtb1 As DataTable = Nothing
                                    ' Without an object the object-level lookup is skipped. dtb1
                                    ' then stays Nothing, which the check below allows for.
                                    If ObjID <> String.Empty Then


                                        ' Lookup runs from most to least specific: site plus
                                        ' object, then site only, then a wider match. The first
                                        ' row with a non-empty PNR wins.
                                        strSQl1 = "select   dbo.resolvePNRS(RefPNR,';') as pnr from T_FMS_PERSON_VIRTUELLE_AUTOMATISCHE_ANLAGE where kategorie in (select kategorie from T_FMS_PERSON_VIRTUELLE_AUTOMATISCHE_ANLAGE where refpnr = '" & SqlText(item.ToString.Replace(";", "")) & "')" & vbCrLf
                                        strSQl1 &= "And lieg_id='" & SqlText(rkvid) & "' and obj_id = '" & SqlText(ObjID) & "'"
                                        dtb1 = m_datasource.RunQuery(strSQl1)
                                    Else

                                    End If

                                    If dtb1 IsNot Nothing AndAlso dtb1.Rows.Count > 0 AndAlso dtb1.Rows(0)("PNR") <> String.Empty Then
                                        item = dtb1.Rows(0)("PNR")
                                    Else

                                        strSQl1 = "select  dbo.resolvePNRS(RefPNR,';') as pnr from T_FMS_PERSON_VIRTUELLE_AUTOMATISCHE_ANLAGE where kategorie in (select kategorie from T_FMS_PERSON_VIRTUELLE_AUTOMATISCHE_ANLAGE where refpnr = '" & SqlText(item.ToString.Replace(";", "")) & "')" & vbCrLf
                                        strSQl1 &= "And lieg_id='" & SqlText(rkvid) & "' and obj_id is null"
                                        Dim dtb2 = m_datasource.RunQuery(strSQl1)
                                        If dtb2.Rows.Count > 0 AndAlso dtb2.Rows(0)("PNR") <> String.Empty Then
                                            item = dtb2.Rows(0)("PNR")
                                        Else
                                            ' Only assignments without site and object qualify
                                            ' here, as in the processor chain below.
                                            strSQl1 = "Select    dbo.resolvePNRS(RefPNR,';') as pnr from T_FMS_PERSON_VIRTUELLE_AUTOMATISCHE_ANLAGE where kategorie in (select kategorie from T_FMS_PERSON_VIRTUELLE_AUTOMATISCHE_ANLAGE where refpnr = '" & SqlText(item.ToString.Replace(";", "")) & "')" & vbCrLf
                                            strSQl1 &= "And lieg_id Is null And obj_id Is null "
                                            Dim dtb3 = m_datasource.RunQuery(strSQl1)
                                            If dtb3.Rows.Count > 0 AndAlso dtb3.Rows(0)("PNR") <> String.Empty Then
                                                item = dtb3.Rows(0)("PNR")
                                            Else
                                                ' Only when no assignment row exists is the virtual
                                                ' person expanded into real persons.
                                                Dim PersList As New HashSet(Of String)

                                                Dim strPersNAme As String = ""
                                                Dim persarr() As String = item.ToString.Split(";")
                                                For Each itemp As String In persarr
                                                    If itemp <> String.Empty Then
                                                        Call ISH.BLL.FMPersonVirtuelle.GetZuweisungRealePersonen(ds, itemp, True, 1, PersList)
                                                        For Each pers As String In PersList
                                                            strPersNAme &= pers & ";"
                                                        Next
                                                    End If
                                                Next
                                                item = strPersNAme
                                            End If
                                        End If
                                    End If

                                End If
                                ' The first entry is kept as is. Later ones add only names not yet
                                ' present, e.g. "A;B" then "B;C" gives "A;B;C".
                                If verantwortliche <> String.Empty Then
                                    Dim persarr() As String = item.ToString.Split(";")
                                    For Each persName As String In persarr
                                        If persName <> String.Empty Then
                                            If Not verantwortliche.Split(";"c).Contains(persName) Then verantwortliche &= ";" & persName
                                        End If
                                    Next
                                Else
                                    verantwortliche = item
                                End If
                            End If
                        Next

                        ' With nothing resolved the stored value is left untouched.
                        If verantwortliche.ToString <> String.Empty Then
                            ' Updates the site copies of this item: rows in this catalog that
                            ' refer to it, are still active and belong to an active definition of
                            ' this site.
                            Dim cmdSql = "update t_umw_items set" & vbCrLf
                            cmdSql &= "verantwortung='" & SqlText(verantwortliche) & "'" & vbCrLf
                            cmdSql &= "where catalogidref=" & catID & vbCrLf
                            cmdSql &= "and itemidref=" & dr("autoid") & vbCrLf
                            cmdSql &= "and status is null" & vbCrLf
                            cmdSql &= "and catalogid in (select autoid from t_umw_definitionen where LiegID = '" & SqlText(strLiegID.TrimEnd("-"c)) & "' and status is null)" & vbCrLf
                            ds.ExcecuteNonQuery(cmdSql)
                        End If

                        'Bearbeiter
                        Dim bearbeitungsliste As New List(Of String)
                        strarr = dr("bearbeiter").ToString.Split(";")
                        For Each item As String In strarr
                            If item <> String.Empty Then
                                strsql = "Select * From t_fms_person where pnr='" & SqlText(item.ToString.Replace(";", "")) & "'"
                                Dim ptb = m_datasource.RunQuery(strsql)
                                If ptb.Rows.Count > 0 Then
                                    Dim strSQl2 As String = ""
                                    Dim dtb1 As DataTable = Nothing
                                    If ObjID <> String.Empty Then

                                        strSQl2 = "select   dbo.resolvePNRS(RefPNR,';') as pnr from T_FMS_PERSON_VIRTUELLE_AUTOMATISCHE_ANLAGE where kategorie in (select kategorie from T_FMS_PERSON_VIRTUELLE_AUTOMATISCHE_ANLAGE where refpnr = '" & SqlText(item.ToString.Replace(";", "")) & "')" & vbCrLf
                                        strSQl2 &= "And lieg_id='" & SqlText(rkvid) & "' and obj_id = '" & SqlText(ObjID) & "'"
                                        dtb1 = m_datasource.RunQuery(strSQl2)
                                    End If

                                    If dtb1 IsNot Nothing AndAlso dtb1.Rows.Count > 0 AndAlso dtb1.Rows(0)("PNR") <> String.Empty Then
                                        item = dtb1.Rows(0)("PNR")
                                    Else

                                        strSQl2 = "select  dbo.resolvePNRS(RefPNR,';') as pnr from T_FMS_PERSON_VIRTUELLE_AUTOMATISCHE_ANLAGE where kategorie in (select kategorie from T_FMS_PERSON_VIRTUELLE_AUTOMATISCHE_ANLAGE where refpnr = '" & SqlText(item.ToString.Replace(";", "")) & "')" & vbCrLf
                                        strSQl2 &= "And lieg_id='" & SqlText(rkvid) & "' and obj_id is null"
                                        Dim dtb2 = m_datasource.RunQuery(strSQl2)
                                        If dtb2.Rows.Count > 0 AndAlso dtb2.Rows(0)("PNR") <> String.Empty Then
                                            item = dtb2.Rows(0)("PNR")
                                        Else

                                            strSQl2 = "Select    dbo.resolvePNRS(RefPNR,';') as pnr from T_FMS_PERSON_VIRTUELLE_AUTOMATISCHE_ANLAGE where kategorie in (select kategorie from T_FMS_PERSON_VIRTUELLE_AUTOMATISCHE_ANLAGE where refpnr = '" & SqlText(item.ToString.Replace(";", "")) & "')" & vbCrLf
                                            ' Only assignments without site and object qualify
                                            ' here.
                                            strSQl2 &= "And lieg_id Is null And obj_id Is null "

                                            Dim dtb3 = m_datasource.RunQuery(strSQl2)
                                            If dtb3.Rows.Count > 0 AndAlso dtb3.Rows(0)("PNR") <> String.Empty Then
                                                item = dtb3.Rows(0)("PNR")
                                            Else
                                                Dim PersList As New HashSet(Of String)
                                                Dim strPersNAme As String = ""
                                                Dim persarr() As String = item.ToString.Split(";")
                                                For Each itemp As String In persarr
                                                    If itemp <> String.Empty Then

                                                        Call ISH.BLL.FMPersonVirtuelle.GetZuweisungRealePersonen(ds, itemp, True, 1, PersList)
                                                        For Each pers As String In PersList
                                                            If Not bearbeitungsliste.Contains(pers) Then bearbeitungsliste.Add(pers)

                                                        Next
                                                    End If
                                                Next
                                                ' In this chain the real persons went straight into
                                                ' the list above. Item ends empty, so it is not
                                                ' added again below.
                                                item = strPersNAme
                                            End If
                                        End If
                                    End If
                                End If

                                ' A resolved value holding several names adds each name once, as
                                ' for the responsible persons above.
                                For Each persName As String In item.ToString.Split(";"c)
                                    If Not bearbeitungsliste.Contains(persName) AndAlso persName <> "" Then bearbeitungsliste.Add(persName)
                                Next
                            End If
                        Next


                        ' Adds everyone who signed off any copy of this item at this site, so they
                        ' stay among its processors.
                        Dim strSqlQ As String = "select * from t_umw_items_quittiert where itemautoid in (select autoid from t_umw_items where ItemIDRef=" & dr("autoid") & " and CatalogID in (select autoid from t_umw_definitionen where LiegID = '" & SqlText(strLiegID.TrimEnd("-"c)) & "'))"
                        Dim dtQPers = ds.RunQuery(strSqlQ)
                        For Each drQP As DataRow In dtQPers.Rows
                            If Not bearbeitungsliste.Contains(CStr(drQP("pnr"))) Then bearbeitungsliste.Add(CStr(drQP("pnr")))
                        Next


                        For Each bearbeiteritem In bearbeitungsliste
                            ' The result ends with a semicolon, e.g. "A" and "B" give "A;B;".
                            bearbeiter &= bearbeiteritem & ";"
                        Next


                        If bearbeiter.ToString <> String.Empty Then
                            Dim cmdSql = "update t_umw_items set" & vbCrLf
                            cmdSql &= "bearbeiter='" & SqlText(bearbeiter) & "'" & vbCrLf
                            cmdSql &= "where catalogidref=" & catID & vbCrLf
                            cmdSql &= "and itemidref=" & dr("autoid") & vbCrLf
                            cmdSql &= "and status is null" & vbCrLf
                            cmdSql &= "and catalogid in (select autoid from t_umw_definitionen where LiegID = '" & SqlText(strLiegID.TrimEnd("-"c)) & "' and status is null)" & vbCrLf
                            ds.ExcecuteNonQuery(cmdSql)
                        End If
                    Next
                End If
            Next
            ' Also shown when no row was selected.
            MsgBox("Das Update der Personen war erfolgreich", MsgBoxStyle.Information)
        Catch ex As Exception
            ' Updates already executed before the error are not undone here.
            ISH.LogHandler.ShowError(GetType(UwmMain), "Fehler beim Update der Personen " & vbCrLf & ex.Message, ex)
        End Try


    End Sub




End Class

Module M_Shared
  Public Function NumberFromDB(ByVal Number As String, ByVal NFormat As String) As String
    ' Nothing throws here, outside the Try.
    Dim tNumber As String = Number.Trim

    If tNumber <> String.Empty Then
      Try
        ' Val reads only the leading numeric part and always uses "." as decimal separator,
        ' whatever the culture. For example, "12.5kg" gives 12.5.
        Return Format(Val(Number), NFormat)
      Catch ex As Exception
        Return CStr(0)
      End Try
    End If
    Return CStr(0)

  End Function

  Public Function NumberToDB(ByVal number As String) As Object
    Try
      If number <> String.Empty Then
        ' CDbl follows the current culture. Text it cannot read becomes DBNull.
        Return CDbl(number)
      Else
        Return DBNull.Value
      End If
    Catch ex As Exception
      Return DBNull.Value
    End Try
  End Function

  Public Function DateFromDB(ByVal ndate As String, ByVal NFormat As String) As String
    ' Line breaks are removed first so a value read with a trailing CRLF still parses.
    ndate = ndate.Replace(Chr(13) & Chr(10), "")
    If ndate <> String.Empty Then
      Try
        ' Expects a compact timestamp: four year digits, then two each for month, day and hour,
        ' then minutes. The inserts need at least ten characters; shorter input throws and returns
        ' "".
        Dim ts As String = ndate.Insert(4, ".")
        ts = ts.Insert(7, ".")
        ts = ts.Insert(10, " ")
        ts = ts.Insert(13, ":")
        Dim tDate As Date = CDate(ts)
        Dim tstr = tDate.ToString(NFormat)
        Return tstr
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
      Dim retStr As String = Format(tDate, nformat)
      Return retStr

    Catch ex As Exception
      ' Text that is not a date is passed on unchanged.
      Return ndate
    End Try

  End Function


  Public Function CurrencyFromDB(ByVal Number As Object, ByVal NumFormat As Globalization.NumberFormatInfo) As String
    Try
      If IsDBNull(Number) Then
        Return CStr(0)
      End If
      Dim num As Double = CDbl(Number)

      ' Cloned so the caller's format object is not modified.
      Dim tFormat As Globalization.NumberFormatInfo = DirectCast(NumFormat.Clone, Globalization.NumberFormatInfo)
      ' The symbol is blanked so only the number and separators remain.
      tFormat.CurrencySymbol = ""
      ' When the decimal separator equals the group separator, the result is rewritten with "." as
      ' decimal mark and no group separators. For example, with "." as group separator 1234.5
      ' becomes "1.234,50" and then "1234.50".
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
      If fName <> String.Empty Then
        Dim tImg As Image
        ' Any read or decode error returns Nothing via the handler. The image reads from a copy
        ' in memory, which stays open with it; the file itself is closed.
        Using fStream As New IO.FileStream(fName, IO.FileMode.Open, IO.FileAccess.Read)
          Dim mStream As New IO.MemoryStream()
          fStream.CopyTo(mStream)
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
      ' A missing or unset configured folder gives Nothing.
      If System.IO.Directory.Exists(fPath) Then
        Dim tpath As String = System.IO.Path.Combine(fPath, InvNr)
        Dim tpathList As New List(Of String)
        tpathList.Add(tpath & ".jpg")
        tpathList.Add(tpath & ".bmp")
        tpathList.Add(tpath & ".gif")
        tpathList.Add(tpath & ".png")

        ' Check for all possible Fileextensions
        For Each tpath In tpathList
          ' Extensions are tried in the order jpg, bmp, gif, png, and the first existing file
          ' wins.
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
      ' Accepts exactly six digits. Nothing throws and returns False.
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
      ' m_AllowNull is never assigned in this class, so this is always False.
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
      ' Fixed text; m_ErrorText is not used.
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
      ' m_AllowNull is never assigned in this class, so this is always False.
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
