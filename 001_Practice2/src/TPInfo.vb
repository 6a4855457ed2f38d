' Reads, edits and saves driver details keyed by a transponder number, and bulk-imports them from
' a tab-separated UTF-8 text file. getTPinfo fills the properties from the read-only database and
' sets noRecord when nothing is stored. saveTPInfo writes the current properties back through the
' pass-data database. Import reuses both for each line: load, overwrite, save.
Imports Microsoft.VisualBasic

Public Class TPInfo
    Public Property noRecord As Boolean
    Public Property TPNum As String
    Public Property ClassName As String
    Public Property DriverName As String
    Public Property DriverNameSub As String
    Public Property TeamName As String
    Public Property MailAddress As String
    Public Property HideData As Integer

    Public Sub New()
    End Sub

    Public Sub getTPinfo(ByVal pTPNum As String)
        ' The number is kept even when no row is found, so a following save still targets it.
        _TPNum = pTPNum
        Dim tmp As DataTable = FormMain.mDecoder.mDB_UI_ReadOnly.SelectTPInfo(pTPNum)
        If tmp.Rows.Count > 0 Then
            With tmp.Rows(0)
                _ClassName = .Item("class").ToString
                _DriverName = .Item("driver_name").ToString
                _DriverNameSub = .Item("driver_name_sub").ToString
                _TeamName = .Item("team").ToString
                _MailAddress = .Item("mail_add").ToString
                _HideData = CInt(.Item("data_hide"))
            End With
            noRecord = False
        Else
            _ClassName = ""
            _DriverName = ""
            _DriverNameSub = ""
            _TeamName = ""
            _MailAddress = ""
            _HideData = 0
            noRecord = True
        End If
        tmp.Dispose()
    End Sub

    Public Sub saveTPInfo()
        FormMain.mDecoder.mDB_PassData.SaveTPInfo(_TPNum, _DriverName, _DriverNameSub, _TeamName, _ClassName, _MailAddress, _HideData)
    End Sub

    ''' <summary>
    ''' ドライバーリストのインポート、インポート後の結果は成否を返す
    ''' </summary>
    ''' <param name="pFileName">インポートするドライバーリストのファイル名</param>
    ''' <returns>真:成功、偽:失敗</returns>
    ''' <remarks></remarks>
    Public Function Import(ByVal pFileName As String)
        Dim result As Boolean = True
        Using csvReader As FileIO.TextFieldParser = New FileIO.TextFieldParser(pFileName, System.Text.Encoding.GetEncoding("UTF-8"))

            Try
                csvReader.TextFieldType = FileIO.FieldType.Delimited
                csvReader.SetDelimiters(New String() {vbTab})
                Do Until csvReader.EndOfData
                    Dim data() As String = csvReader.ReadFields()
                    ' Each line has its own handler: a line with fewer than three fields, or one
                    ' that fails to save, is skipped and the import goes on.
                    Try
                        ' Loading first means optional columns that are missing or empty keep the
                        ' values already stored for that number (blank for a new one), and
                        ' HideData is never changed by an import.
                        getTPinfo(data(0))
                        TPNum = data(0)
                        ClassName = data(1)
                        DriverName = data(2)
                        ' Columns in order: number, class, driver name, then optional sub name,
                        ' team and mail address.
                        If data.Count > 3 AndAlso data(3) <> "" Then
                            DriverNameSub = data(3)
                        End If
                        If data.Count > 4 AndAlso data(4) <> "" Then
                            TeamName = data(4)
                        End If
                        If data.Count > 5 AndAlso data(5) <> "" Then
                            MailAddress = data(5)
                        End If
                        saveTPInfo()
                    Catch ex As Exception

                    End Try
                Loop
            Catch ex As Exception
                ' Only failures outside the per-line handler, such as a line the parser cannot
                ' read, reach here; a timestamped line is appended to Exception.log and False is
                ' returned.
                My.Computer.FileSystem.WriteAllText("Exception.log", Now.ToString & " Import " & pFileName & vbNewLine, True, System.Text.Encoding.ASCII)
                result = False
            End Try
        End Using
        Return result
    End Function

End Class
