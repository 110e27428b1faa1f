' Saves and loads the mail accounts, the application settings and the ignore-mail rules, moving
' each from XML files to plain "Key=Value" text files. Savers build the text with AddKeyValueLine
' and write it in Shift_JIS through WriteFile. They then delete the XML file, so later loads take
' the .dat path. Loaders read with ReadFile, split each line at its first "=", try the value as
' Boolean, Integer and Single, and assign by upper-cased key. The shared state is
' g_MailAccountManager, g_AppSettings and g_IgnoreMailConditionalManager. They must exist before
' loading, and DefaultSetting runs before LoadSettings_Version2 so that keys absent from the file
' keep their defaults. Helpers at the end format seconds as text and map column keys to display
' names.
Imports System.IO
Imports System.Text

Module modSaveSettings


    ''' <summary>
    ''' Writes each account to its own file, MailAccount_1.dat for index 0, MailAccount_2.dat for
    ''' index 1, and so on. The password is encrypted only for the write and then restored, so the
    ''' account objects in memory keep plain text. Returns False when a file could not be written.
    ''' </summary>
    Public Function SaveMailAccount() As Boolean
        ' bSaved starts True and is combined with each write result, so one failed file makes the
        ' result False while the remaining accounts are still written.
        Dim i As Integer
        Dim str_filename As String
        Dim bSaved As Boolean = True
        Try
            ' With no accounts the loop body never runs, and the cleanup below deletes
            ' MailAccount_1.dat upward, so no account files remain.
            For i = 0 To g_MailAccountManager.Count - 1
                With g_MailAccountManager
                    Dim strPassword As String
                    ' The plain password is kept so it can be put back after the write; otherwise
                    ' the object would hold the encrypted text and the next save would encrypt it
                    ' a second time.
                    strPassword = .Item(i).Password
                    .Item(i).Password = EncryptString(strPassword, "ENCRYPTION_KEY_PLACEHOLDER")

                    ' Numbering from 1 matches the loader, which starts at MailAccount_1.dat and
                    ' stops at the first missing number.
                    str_filename = "Account\MailAccount_" & CStr(i + 1) & ".dat"
                    ' The write call sits on the left of And and And evaluates both operands, so
                    ' every account is written whatever bSaved already holds.
                    bSaved = SaveMailAccount_Version2(str_filename, .Item(i)) And bSaved

                    .Item(i).Password = strPassword
                End With
            Next
            '削除したアカウントの古いファイルが残らないように、続きの番号のファイルを消す
            i = g_MailAccountManager.Count + 1
            ' Example: with 3 accounts and files 1 to 5 on disk, i starts at 4, files 4 and 5 are
            ' deleted, and the loop stops at 6. A gap ends the loop, so a file past a missing
            ' number stays.
            Do While Dir("Account\MailAccount_" & CStr(i) & ".dat") <> ""
                Kill("Account\MailAccount_" & CStr(i) & ".dat")
                i += 1
            Loop
            ' Deleting the old XML files is what makes LoadMailAccount use the .dat files from now
            ' on, since it only reads them when no XML account loads. They stay when a .dat file
            ' could not be written, and a failed delete is ignored.
            If bSaved Then
                Try
                    ' The wildcard removes every .xml file in the Account folder, not only the
                    ' *_pop.xml files the loader reads.
                    Kill("Account\*.xml")
                Catch
                End Try
            End If
            ' If an exception escapes the loop, the Catch below swallows it and the function ends
            ' with the default Boolean, False.
            Return bSaved
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Phase one adds every *_pop.xml account whose Version is 1.0. Phase two reads the numbered
    ''' .dat files, but only when the manager is still empty. Accounts already in the manager before
    ''' the call are kept and also make phase two skip. The result is True when the manager holds at
    ''' least one account afterwards.
    ''' </summary>
    Public Function LoadMailAccount() As Boolean
        Dim tmp_DirectoryReader As String
        Dim str_filename As String
        Dim obj As Object
        Dim mailacc As CMailAccountManager.CMailAccount

        Try
            ' Dir with a pattern starts the listing and Dir() with no argument at the end of the
            ' loop returns the next match, until it returns "".
            tmp_DirectoryReader = Dir("Account\*_pop.xml")
            Do Until tmp_DirectoryReader = ""
                ' Each file has its own Try, so a file that fails to deserialize is skipped and
                ' the listing continues.
                Try

                    ' Both are reset so that a failed read cannot reuse the object from the
                    ' previous file.
                    obj = Nothing
                    mailacc = Nothing

                    str_filename = "Account\" & tmp_DirectoryReader
                    XMLReadFile(str_filename, obj, GetType(CMailAccountManager.CMailAccount))
                    If Not obj Is Nothing Then
                        mailacc = CType(obj, CMailAccountManager.CMailAccount)
                        ' Files with any other version are ignored without an error.
                        Select Case mailacc.Version
                            Case 1.0!
                                ' Passwords are decrypted before the account is added, so the
                                ' manager holds plain text; SaveMailAccount encrypts again only
                                ' for the write.
                                mailacc.Password = DecryptString(mailacc.Password, "ENCRYPTION_KEY_PLACEHOLDER")
                                g_MailAccountManager.Add(mailacc)
                        End Select
                    End If
                Catch
                End Try
                tmp_DirectoryReader = Dir()
            Loop
        Catch
        End Try


        Dim isDatLoaded As Boolean
        isDatLoaded = False
        Try
            ' Reading .dat only when the XML files gave nothing keeps the same accounts from
            ' loading twice while both kinds of file exist.
            If g_MailAccountManager.Count = 0 Then


                'Dir() の順（Mono ではディレクトリの順）ではなく、保存した番号の順に読む（アカウントの ID とキャッシュが順に付く）
                Dim nFile As Integer = 1
                ' Example: with files 1, 2 and 4, files 1 and 2 load, the Dir check fails at 3,
                ' and file 4 is never read.
                tmp_DirectoryReader = "MailAccount_1.dat"
                Do While Dir("Account\" & tmp_DirectoryReader) <> ""
                    Try
                        obj = Nothing
                        mailacc = Nothing

                        str_filename = "Account\" & tmp_DirectoryReader
                        ' The parser always replaces mailacc with a new object, so the Version
                        ' check below is what rejects a file that did not parse as version 2.
                        LoadMailAccount_Version2(str_filename, mailacc)
                        If Not mailacc Is Nothing Then
                            Select Case mailacc.Version
                                Case 2.0!
                                    mailacc.Password = DecryptString(mailacc.Password, "ENCRYPTION_KEY_PLACEHOLDER")
                                    g_MailAccountManager.Add(mailacc)
                                    isDatLoaded = True
                            End Select
                        End If
                    Catch
                    End Try
                    ' The counter advances even when a file failed, so one bad file does not stop
                    ' the later numbers from loading.
                    nFile += 1
                    tmp_DirectoryReader = "MailAccount_" & nFile & ".dat"
                Loop

            End If
        Catch
        End Try

        ' True only if some account is in the manager, whether it came from XML, .dat, or was
        ' there before the call.
        LoadMailAccount = g_MailAccountManager.Count <> 0
    End Function
    ''' <summary>
    ''' Builds a new account from a version 2 text file and returns it through c; any earlier object
    ''' in c is dropped. The password is left as stored, and LoadMailAccount decrypts it. Unknown
    ''' keys are ignored. A repeated key overwrites the earlier value, except conditional items,
    ''' which add up. A failing line is skipped by its own Try.
    ''' </summary>
    Public Sub LoadMailAccount_Version2(ByVal strFile As String, ByRef c As CMailAccountManager.CMailAccount)
        Dim strTexts As String
        ReadFile(strFile, strTexts)
        Dim strLines() As String
        ' Only CRLF separates lines here, whereas the settings and ignore loaders also accept a
        ' bare LF.
        strLines = Split(strTexts, vbNewLine)

        c = New CMailAccountManager.CMailAccount
        Dim nCount As Integer
        ' nCount is the index of the next conditional item, so it also equals the number of items
        ' stored so far.
        Try
            With c
                Dim strValue As String
                Dim strLine As String
                For Each strLine In strLines
                    If strLine <> "" Then
                        Dim strArray() As String
                        ' A line without "=" makes strArray(1) throw. strValue then stays "", and
                        ' the whole line is used as the key, which normally matches no case.
                        strValue = ""
                        Try
                            strArray = Split(strLine, "=", 2)
                            strValue = strArray(1)
                        Catch
                        End Try
                        Dim bValue As Boolean
                        Dim nValue As Integer
                        Dim fValue As Single

                        ' Every value is tried as all three types, and each case uses only the one
                        ' it needs. These locals are declared without an initializer, so VB keeps
                        ' their value across iterations, and a failed conversion leaves the value
                        ' from an earlier line.
                        Try
                            bValue = CBool(strValue)
                        Catch ex As Exception
                        End Try
                        Try
                            nValue = CInt(strValue)
                        Catch ex As Exception
                        End Try
                        Try
                            fValue = CSng(strValue)
                        Catch ex As Exception
                        End Try
                        Try
                            ' UCase makes keys case-insensitive; the saver writes mixed case such
                            ' as "POP_Host".
                            Select Case UCase(strArray(0))
                                Case "VERSION"
                                    ' The saver writes Version as 2, so "Version=2" reads back as
                                    ' 2.0 and passes the check in LoadMailAccount.
                                    .Version = fValue
                                Case "NAME"
                                    .Name = strValue
                                Case "POP_HOST"
                                    .Host = strValue
                                Case "POP_PORT"
                                    .Port = nValue
                                Case "POP_USERNAME"
                                    .UserName = strValue
                                Case "POP_PASSWORD"
                                    .Password = strValue
                                Case "POP_ALGORITHM"
                                    .Algorithm = nValue
                                Case "POP_MAILCHECKMODE"
                                    .MailCheckMode = nValue
                                Case "POP_ENABLED"
                                    .Enabled = bValue

                                Case "MAILADDRESS"
                                    .SMTP.MailAddress = strValue
                                Case "SMTP_HOST"
                                    .SMTP.Host = strValue
                                Case "SMTP_USERNAME"
                                    .SMTP.UserName = strValue
                                Case "SMTP_PORT"
                                    .SMTP.Port = nValue
                                Case "SMTP_AUTORESPONCE_ENABLED"
                                    .SMTP.bEnabled = bValue

                                Case "SMTP_AUTORESPONCE_HEADER"
                                    ' The header and body go through the same
                                    ' EncryptString/DecryptString pair with the same key as in the
                                    ' saver, because the plain text can span several lines and
                                    ' would break the line format.
                                    .SMTP.Responce.Mail.Header = DecryptString(strValue, "X")
                                Case "SMTP_AUTORESPONCE_BODY"
                                    .SMTP.Responce.Mail.Body = DecryptString(strValue, "X")
                                Case "SMTP_AUTORESPONCE_CONDITIONALITEMS"
                                    ' The array grows by one per item line. The first item uses
                                    ' ReDim without Preserve, which replaces any array the new
                                    ' object came with. Example: three item lines give indices 0,
                                    ' 1 and 2 and a length of 3.
                                    If nCount = 0 Then
                                        ReDim .SMTP.Responce.ConditionalItems(0)
                                    Else
                                        ReDim Preserve .SMTP.Responce.ConditionalItems(nCount)
                                    End If

                                    Dim strItems() As String
                                    ' Only the first ":" splits, so the value may contain colons.
                                    ' A line without ":" throws at strItems(1) before nCount
                                    ' grows, so the next item line reuses that slot.
                                    strItems = Split(strValue, ":", 2)
                                    .SMTP.Responce.ConditionalItems(nCount) = New CMailAccountManager.CMailAccount.AutoResponceAccount.Conditional
                                    .SMTP.Responce.ConditionalItems(nCount).Name = strItems(0)
                                    .SMTP.Responce.ConditionalItems(nCount).Value = strItems(1)
                                    nCount += 1
                            End Select

                        Catch
                        End Try
                    End If
                Next
            End With
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Serializes one account as version 2 text and writes it through WriteFile. The caller passes
    ''' the password already encrypted, and it is written as given. The result is WriteFile's
    ''' result, or the default False if building the text throws.
    ''' </summary>
    Public Function SaveMailAccount_Version2(ByVal strFile As String, ByVal c As CMailAccountManager.CMailAccount) As Boolean
        Dim strLine As String
        strLine = ""
        Try
            With c
                AddKeyValueLine(strLine, "Version", 2)
                AddKeyValueLine(strLine, "Name", .Name)
                AddKeyValueLine(strLine, "POP_Host", .Host)
                AddKeyValueLine(strLine, "POP_Port", .Port)
                AddKeyValueLine(strLine, "POP_UserName", .UserName)
                AddKeyValueLine(strLine, "POP_Password", .Password)
                AddKeyValueLine(strLine, "POP_Algorithm", .Algorithm)
                AddKeyValueLine(strLine, "POP_MailCheckMode", .MailCheckMode)
                AddKeyValueLine(strLine, "POP_Enabled", .Enabled)

                AddKeyValueLine(strLine, "MailAddress", .SMTP.MailAddress)
                AddKeyValueLine(strLine, "SMTP_Host", .SMTP.Host)
                AddKeyValueLine(strLine, "SMTP_UserName", .SMTP.UserName)
                AddKeyValueLine(strLine, "SMTP_Port", .SMTP.Port)
                AddKeyValueLine(strLine, "SMTP_AutoResponce_Enabled", .SMTP.bEnabled)

                '複数行なので、キャッシュのヘッダーと同じく一行にして書く
                AddKeyValueLine(strLine, "SMTP_AutoResponce_Header", EncryptString(.SMTP.Responce.Mail.Header, "X"))
                AddKeyValueLine(strLine, "SMTP_AutoResponce_Body", EncryptString(.SMTP.Responce.Mail.Body, "X"))
                ' With no conditional items, no item lines are written, and on load the new
                ' account keeps whatever ConditionalItems it was created with.
                If Not .SMTP.Responce.ConditionalItems Is Nothing Then
                    Dim j As Integer
                    Dim tmp_with As CMailAccountManager.CMailAccount.AutoResponceAccount.Conditional
                    For j = 0 To .SMTP.Responce.ConditionalItems.Length - 1
                        tmp_with = .SMTP.Responce.ConditionalItems(j)
                        ' The loader splits this at the first ":", so a Name containing ":" will
                        ' not read back as the same Name and Value.
                        AddKeyValueLine(strLine, "SMTP_AutoResponce_ConditionalItems", tmp_with.Name & ":" & tmp_with.Value)
                    Next
                End If
            End With
            Return WriteFile(strFile, strLine)
        Catch
        End Try
    End Function

    ''' <summary>
    ''' The XML file is deleted before the text file is written, so the next LoadSetting takes the
    ''' .dat path.
    ''' </summary>
    Public Sub SaveSetting()
        If System.IO.File.Exists("AppSettings.xml") Then
            Kill("AppSettings.xml")
        End If

        SaveSettings_Version2()
    End Sub

    ''' <summary>
    ''' An existing AppSettings.xml takes priority. Otherwise defaults are applied first and
    ''' app-settings.dat overrides only the keys it contains.
    ''' </summary>
    Public Sub LoadSetting()
        If System.IO.File.Exists("AppSettings.xml") Then
            LoadSettings_Version1()
        Else
            DefaultSetting()
            ' If app-settings.dat cannot be read, strTexts stays Nothing, Split yields a single
            ' empty line, and the defaults remain.
            LoadSettings_Version2()
        End If

    End Sub
    ''' <summary>
    ''' Writes the whole g_AppSettings as XML through XMLWriteFile; SaveSetting uses the text format
    ''' instead.
    ''' </summary>
    Public Sub SaveSettings_Version1()
        XMLWriteFile("AppSettings.xml", g_AppSettings, GetType(CAppSettings))
    End Sub

    ''' <summary>
    ''' DefaultSetting runs on the current g_AppSettings, which must already exist, and is then
    ''' replaced by the deserialized object. DefaultMailListIcons() fills only the list icon paths
    ''' the XML left empty.
    ''' </summary>
    Public Sub LoadSettings_Version1()
        Dim obj As Object
        Try
            DefaultSetting()

            XMLReadFile("AppSettings.xml", obj, GetType(CAppSettings))
            g_AppSettings = CType(obj, CAppSettings)
            DefaultMailListIcons()
        Catch
        End Try


        ' If XMLReadFile throws, g_AppSettings keeps the defaulted object. If it returns Nothing,
        ' g_AppSettings becomes Nothing, DefaultMailListIcons throws inside the Try, and this
        ' branch builds a fresh defaulted object.
        If g_AppSettings Is Nothing Then
            g_AppSettings = New CAppSettings
            DefaultSetting()
        Else
            ' For any version other than 1.0 the deserialized object is kept as it is.
            Select Case g_AppSettings.Version
                Case 1.0!
                    g_AppSettings = CType(obj, CAppSettings)
            End Select
        End If
    End Sub
    ''' <summary>
    ''' Overwrites the listed fields of the existing g_AppSettings, so it needs that object,
    ''' g_MainForm and g_Columns to be in place. Fields it does not set keep their current values.
    ''' </summary>
    Public Sub DefaultSetting()
        Dim strDir As String
        With g_AppSettings
            ' SaveSettings_Version2 writes this value back, so a settings file created from
            ' defaults reads "Version=2".
            .Version = 2.0!

            .MainWindow_Bounds.Left = 0
            .MainWindow_Bounds.Top = 0
            ' The default window size is whatever size the main form has when defaults are
            ' applied.
            .MainWindow_Bounds.Width = g_MainForm.Width
            .MainWindow_Bounds.Height = g_MainForm.Height
            .MainWindow_MailList_Font.SetFont("ＭＳ Ｐゴシック", 11.0!, 0)
            ' Colors are stored as the signed Int32 from ToArgb, the form the loader reads back
            ' with CInt; Color.Black gives -16777216 and Color.White gives -1.
            .MainWindow_MailList_Text_Color = Color.Black.ToArgb
            .MainWindow_MailList_Back_Color = Color.White.ToArgb
            .MainWindow_MailList_Back_Alpha = 0
            .MainWindow_MailList_BackgroundImage = ""
            .MainWindow_Log_Font.SetFont("ＭＳ ゴシック", 11.0!, 0)
            .MainWindow_Log_Text_Color = Color.Black.ToArgb
            .MainWindow_Log_Back_Color = Color.White.ToArgb
            .MainWindow_Tab_Font.SetFont("ＭＳ ゴシック", 11.0!, 0)
            .MainWindow_Tab_Text_Color = Color.Black.ToArgb
            .MainWindow_Tab_Back_Color = Color.White.ToArgb
            .MainWindow_Statusbar_Font.SetFont("ＭＳ ゴシック", 11.0!, 0)
            .MainWindow_Statusbar_Text_Color = Color.Black.ToArgb
            .MainWindow_Statusbar_Back_Color = Color.White.ToArgb
            .MainWindow_SaveBounds = True

            .MailCheck_Auto = True
            .MailCheck_Interval = 900

            ' Ten entries, indices 0 to 9. A settings file with column lines replaces this whole
            ' array, because the loader ReDims it on the first column name.
            .MainWindow_Column_Visibles = New CAppSettings.COLUMN_HEADER(9) {}
            ' Entries store the display name from g_Columns, not the key; if g_Columns has no such
            ' key the name is "".
            .MainWindow_Column_Visibles(0).SetItem(ConvColumn_KeyToName("ATTACH"), 30)
            .MainWindow_Column_Visibles(1).SetItem(ConvColumn_KeyToName("PRIORITY"), 30)
            .MainWindow_Column_Visibles(2).SetItem(ConvColumn_KeyToName("NEW"), 30)
            .MainWindow_Column_Visibles(3).SetItem(ConvColumn_KeyToName("FROM"), 100)
            .MainWindow_Column_Visibles(4).SetItem(ConvColumn_KeyToName("SUBJECT"), 100)
            .MainWindow_Column_Visibles(5).SetItem(ConvColumn_KeyToName("BODY"), 100)
            .MainWindow_Column_Visibles(6).SetItem(ConvColumn_KeyToName("SIZE"), 100, HorizontalAlignment.Right)
            .MainWindow_Column_Visibles(7).SetItem(ConvColumn_KeyToName("RECEIVED_DATE"), 100)
            .MainWindow_Column_Visibles(8).SetItem(ConvColumn_KeyToName("MAILER"), 100)
            .MainWindow_Column_Visibles(9).SetItem(ConvColumn_KeyToName("ACCOUNT"), 100)

            ' Unlike the column entries, the sort column is stored as a key, not a display name.
            .MainWindow_Column_Sort_Key = "RECEIVED_DATE"
            .MainWindow_Column_Sort_Order = System.Windows.Forms.SortOrder.Ascending

            .Startup_MailCheck = False
            .Startup_Minimized = True

            .NotifyWindow_AutoShow = False
            .NotifyWindow_SnapScreen = 3
            .NotifyWindow_WaitTime = 10000 '10秒
            .NotifyWindow_BackgroundImage = ""
            .NotifyWindow_ShowEffect = CAppSettings.ENUM_NOTIFY_SHOW_EFFECT.POPUP
            .NotifyWindow_UseAutoHideen = True
            ' This and the ShowEffect line below overwrite the values set a few lines earlier, so
            ' the defaults in effect are this bitmap and FADEPOPUP.
            .NotifyWindow_BackgroundImage = Application.StartupPath & "\Resource\notifyimage1.bmp"
            .NotifyWindow_ShowEffect = CAppSettings.ENUM_NOTIFY_SHOW_EFFECT.FADEPOPUP
            .NotifyWindow_UseTransparencyColor = True
            .NotifyWindow_TransparencyColor = Color.FromArgb(255, 41, 90, 148).ToArgb
            .NotifyWindow_BorderStyle = 0


            With .PreviewWindow_Bounds
                .Left = 0
                .Top = 0
                .Width = 320
                .Height = 400
            End With
            .PreviewWindow_Style = 0
            .PreviewWindow_Font.SetFont("ＭＳ ゴシック", 11.0!, 0)
            .PreviewWindow_UnFixed_FontName = "ＭＳ Ｐゴシック"
            .PreviewWindow_Text_Color = Color.Black.ToArgb
            .PreviewWindow_Back_Color = Color.White.ToArgb
            .PreviewWindow_Attachments_AutoShowImage = True

            .MainWindow_Toolbar_Visible = True
            .MainWindow_Toolbar_Text_Visible = True
            .MainWindow_Statusbar_Visible = True

            ' Icon paths are absolute, built from the startup folder at the time defaults are
            ' applied.
            strDir = Application.StartupPath & "\Resource\"
            .Icon_Waiting = strDir & "ic_wait.ico"
            .Icon_Communication = strDir & "ic_com.ico"
            .Icon_NewMail = strDir & "ic_new.ico"


            ' DefaultMailListIcons() only fills list icon paths that are still empty, so calling it
            ' here sets them for a fresh settings object.
            DefaultMailListIcons()

            .NotifyBalloon_Use = True
        End With
    End Sub
    ''' <summary>
    ''' Gives each mail-list icon path a default under the startup Resource folder when it is
    ''' Nothing or "". Paths that already hold a value are left alone. Values later read from
    ''' app-settings.dat are not passed through here, so an empty value from the file stays empty.
    ''' </summary>
    Public Sub DefaultMailListIcons()
        Dim strDir As String
        strDir = Application.StartupPath & "\Resource\"
        With g_AppSettings
            If .Icon_MailList_NewMail Is Nothing OrElse .Icon_MailList_NewMail = "" Then
                .Icon_MailList_NewMail = strDir & "ic_new.ico"
            End If
            If .Icon_MailList_Attachment Is Nothing OrElse .Icon_MailList_Attachment = "" Then
                .Icon_MailList_Attachment = strDir & "ic_attach.ico"
            End If
            If .Icon_MailList_Priority Is Nothing OrElse .Icon_MailList_Priority = "" Then
                .Icon_MailList_Priority = strDir & "ic_priority.ico"
            End If
        End With
    End Sub

    ''' <summary>
    ''' Loads the ignore rules from ignore.imc.xml when that file exists, falling back to defaults
    ''' if it yields nothing. Otherwise it reads ignore.dat into a single group at index 0, with one
    ''' Item per "Item=Name:Value" line. The manager must already exist for the text path. Any
    ''' exception ends the load silently, keeping whatever was read so far.
    ''' </summary>
    Public Sub LoadIgnoreMailConditional()
        Dim i As Integer
        Dim o As Object
        Try
            If System.IO.File.Exists("ignore.imc.xml") Then
                Try
                    ' If deserialization throws, the manager keeps its earlier value; if it
                    ' returns Nothing, the manager becomes Nothing and is rebuilt with defaults
                    ' below.
                    XMLReadFile("ignore.imc.xml", o, GetType(CIgnoreMailConditionalManager))
                    g_IgnoreMailConditionalManager = CType(o, CIgnoreMailConditionalManager)
                Catch
                End Try


                If g_IgnoreMailConditionalManager Is Nothing Then
                    g_IgnoreMailConditionalManager = New CIgnoreMailConditionalManager
                    DefaultIgnoreMailConditional()
                    ' Returning here keeps ignore.dat from being read once the XML file exists,
                    ' even when that file held nothing usable.
                    Exit Sub
                Else
                    Select Case g_IgnoreMailConditionalManager.Version
                        Case 1.0!
                            g_IgnoreMailConditionalManager = CType(o, CIgnoreMailConditionalManager)
                    End Select
                End If
                Exit Sub
            End If

            Dim strTexts As String
            ReadFile("ignore.dat", strTexts)
            Dim strLines() As String
            strLines = Split(Replace(strTexts, vbCrLf, vbLf), vbLf)     'app-settings.dat と同じく LF の行も

            Dim strValue As String
            ' All groups are replaced by one new group, and its Name is not set on this path; the
            ' saver flattens every group's items into one list, so this restores them as a single
            ' group.
            ReDim g_IgnoreMailConditionalManager.Items(0)
            g_IgnoreMailConditionalManager.Items(0) = New CIgnoreMailConditionalManager.ItemGroup
            With g_IgnoreMailConditionalManager.Items(0)
                Dim strLine As String
                For Each strLine In strLines
                    If strLine <> "" Then
                        Dim strArray() As String
                        ' This loop has no per-line Try, so a line without "=" or an Item without
                        ' ":" throws to the outer Catch and stops the rest of the file from
                        ' loading.
                        strArray = Split(strLine, "=", 2)
                        strValue = strArray(1)

                        Select Case UCase(strArray(0))
                            Case "ITEM"
                                Dim strItems() As String
                                strItems = Split(strValue, ":", 2)
                                ' i starts at 0, so the first Item replaces the group's array and
                                ' later ones extend it by one while keeping earlier entries.
                                If i = 0 Then
                                    ReDim .Items(i)
                                Else
                                    ReDim Preserve .Items(i)
                                End If
                                .Items(i) = New CIgnoreMailConditionalManager.ItemGroup.Item
                                .Items(i).Name = strItems(0)
                                .Items(i).Value = strItems(1)
                                i += 1
                            Case "VERSION"
                                g_IgnoreMailConditionalManager.Version = CSng(strValue)
                        End Select
                    End If
                Next
            End With
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Writes the Version line followed by one "Item=Name:Value" line for every item in every
    ''' group. Groups that are Nothing, and groups without items, are skipped. Group names are not
    ''' written. The manager must not be Nothing.
    ''' </summary>
    Public Sub SaveIgnoreMailConditional()
        Dim i As Integer
        Dim j As Integer
        Dim strLine As String
        strLine = ""
        With g_IgnoreMailConditionalManager
            AddKeyValueLine(strLine, "Version", g_IgnoreMailConditionalManager.Version)
            If Not .Items Is Nothing Then
                For i = 0 To .Items.Length - 1
                    If Not .Items(i) Is Nothing Then
                        Dim tmp_with As CIgnoreMailConditionalManager.ItemGroup
                        tmp_with = .Items(i)
                        If Not tmp_with.Items Is Nothing Then
                            Dim tmp_with2 As CIgnoreMailConditionalManager.ItemGroup.Item
                            For j = 0 To tmp_with.Items.Length - 1
                                tmp_with2 = tmp_with.Items(j)
                                AddKeyValueLine(strLine, "Item", tmp_with2.Name & ":" & tmp_with2.Value)
                            Next
                        End If
                    End If
                Next
            End If
        End With
        ' If the write fails, the XML file is kept, so the next load still uses it.
        If Not WriteFile("ignore.dat", strLine) Then Exit Sub

        ' Removing the XML file makes the next load read ignore.dat once it is written. A failed
        ' delete is ignored.
        Try
            Kill("ignore.imc.xml")
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Resets the manager to one group named "default" holding one new Item, replacing any groups
    ''' it had.
    ''' </summary>
    Public Sub DefaultIgnoreMailConditional()
        With g_IgnoreMailConditionalManager
            ReDim .Items(0)
            .Items(0) = New CIgnoreMailConditionalManager.ItemGroup
            With .Items(0)
                .Name = "default"
                ReDim .Items(0)
                .Items(0) = New CIgnoreMailConditionalManager.ItemGroup.Item
            End With
        End With
    End Sub

    ''' <summary>
    ''' Applies each known key in app-settings.dat to the existing g_AppSettings and leaves fields
    ''' without a line unchanged. Lists come from repeated keys: toolbar buttons use the counter j,
    ''' and columns use i, with each column expected as Name, Width, Align lines in that order.
    ''' </summary>
    Public Sub LoadSettings_Version2()
        Dim strTexts As String
        ReadFile("app-settings.dat", strTexts)
        Dim strLines() As String
        '手で書き足した行は LF で終わることがある（Linux）。CRLF でだけ分けると前の行の値に続いてしまう
        strLines = Split(Replace(strTexts, vbCrLf, vbLf), vbLf)

        With g_AppSettings
            Dim strValue As String
            Dim strLine As String
            For Each strLine In strLines
                If strLine <> "" Then
                    Dim strArray() As String
                    strValue = ""
                    Try
                        strArray = Split(strLine, "=", 2)
                        strValue = strArray(1)
                    Catch
                    End Try

                    ' As in the account parser, these locals keep the previous line's value when a
                    ' conversion fails, because VB does not reset block locals declared without an
                    ' initializer.
                    Dim bValue As Boolean
                    Dim nValue As Integer
                    Dim fValue As Single
                    Try
                        bValue = CBool(strValue)
                    Catch ex As Exception
                    End Try
                    Try
                        nValue = CInt(strValue)
                    Catch ex As Exception
                    End Try
                    Try
                        fValue = CSng(strValue)
                    Catch ex As Exception
                    End Try
                    ' These counters keep their value across loop iterations for the same reason,
                    ' which lets repeated keys fill successive array slots.
                    Dim i As Integer
                    Dim j As Integer
                    Try
                        Select Case UCase(strArray(0))
                            Case "VERSION"
                                .Version = fValue
                            Case "MAINWINDOW_SAVEBOUNDS"
                                .MainWindow_SaveBounds = bValue
                            Case "MAINWINDOW_BOUNDS_LEFT"
                                .MainWindow_Bounds.Left = nValue
                            Case "MAINWINDOW_BOUNDS_TOP"
                                .MainWindow_Bounds.Top = nValue
                            Case "MAINWINDOW_BOUNDS_WIDTH"
                                .MainWindow_Bounds.Width = nValue
                            Case "MAINWINDOW_BOUNDS_HEIGHT"
                                .MainWindow_Bounds.Height = nValue
                            Case "MAINWINDOW_STYLE"
                                .MainWindow_Style = nValue

                            Case "MAINWINDOW_MAILLIST_FONT_FACENAME"
                                .MainWindow_MailList_Font.FaceName = strValue
                            Case "MAINWINDOW_MAILLIST_FONT_SIZE"
                                .MainWindow_MailList_Font.Size = fValue
                            Case "MAINWINDOW_MAILLIST_FONT_STYLE"
                                .MainWindow_MailList_Font.Style = nValue
                            Case "MAINWINDOW_MAILLIST_TEXT_COLOR"
                                .MainWindow_MailList_Text_Color = nValue
                            Case "MAINWINDOW_MAILLIST_BACK_COLOR"
                                .MainWindow_MailList_Back_Color = nValue
                            Case "MAINWINDOW_MAILLIST_USEBACKGROUNDIMAGE"
                                .MainWindow_MailList_UseBackgroundImage = bValue
                            Case "MAINWINDOW_MAILLIST_BACKGROUNDIMAGE"
                                .MainWindow_MailList_BackgroundImage = strValue
                            Case "MAINWINDOW_MAILLIST_BACK_ALPHA"
                                .MainWindow_MailList_Back_Alpha = nValue

                            Case "MAINWINDOW_LOG_FONT_FACENAME"
                                .MainWindow_Log_Font.FaceName = strValue
                            Case "MAINWINDOW_LOG_FONT_SIZE"
                                .MainWindow_Log_Font.Size = fValue
                            Case "MAINWINDOW_LOG_FONT_STYLE"
                                .MainWindow_Log_Font.Style = nValue
                            Case "MAINWINDOW_LOG_TEXT_COLOR"
                                .MainWindow_Log_Text_Color = nValue
                            Case "MAINWINDOW_LOG_BACK_COLOR"
                                .MainWindow_Log_Back_Color = nValue

                            Case "MAINWINDOW_TAB_FONT_FACENAME"
                                .MainWindow_Tab_Font.FaceName = strValue
                            Case "MAINWINDOW_TAB_FONT_SIZE"
                                .MainWindow_Tab_Font.Size = fValue
                            Case "MAINWINDOW_TAB_FONT_STYLE"
                                .MainWindow_Tab_Font.Style = nValue
                            Case "MAINWINDOW_TAB_TEXT_COLOR"
                                .MainWindow_Tab_Text_Color = nValue
                            Case "MAINWINDOW_TAB_BACK_COLOR"
                                .MainWindow_Tab_Back_Color = nValue

                            Case "MAINWINDOW_TOPMOST"
                                .MainWindow_TopMost = bValue
                            Case "MAINWINDOW_SNAPONSCREENEDGE"
                                .MainWindow_SnapOnScreenEdge = bValue

                            Case "MAINWINDOW_TOOLBAR_VISIBLE"
                                .MainWindow_Toolbar_Visible = bValue
                            Case "MAINWINDOW_TOOLBAR_TEXT_VISIBLE"
                                .MainWindow_Toolbar_Text_Visible = bValue
                            Case "MAINWINDOW_TOOLBAR_BUTTONS_ITEMS"
                                ' The first button line replaces the whole array, including
                                ' anything set before loading; each later line extends it by one.
                                If j = 0 Then
                                    j = 0
                                    ReDim .MainWindow_Toolbar_Buttons(j)
                                Else
                                    ReDim Preserve .MainWindow_Toolbar_Buttons(j)
                                End If
                                .MainWindow_Toolbar_Buttons(j) = nValue
                                j += 1

                            Case "MAINWINDOW_STATUSBAR_TEXT_COLOR"
                                .MainWindow_Statusbar_Text_Color = nValue
                            Case "MAINWINDOW_STATUSBAR_BACK_COLOR"
                                .MainWindow_Statusbar_Back_Color = nValue
                            Case "MAINWINDOW_STATUSBAR_VISIBLE"
                                .MainWindow_Statusbar_Visible = bValue

                            Case "MAINWINDOW_STATUSBAR_FONT_FACENAME"
                                .MainWindow_Statusbar_Font.FaceName = strValue
                            Case "MAINWINDOW_STATUSBAR_FONT_SIZE"
                                .MainWindow_Statusbar_Font.Size = fValue
                            Case "MAINWINDOW_STATUSBAR_FONT_STYLE"
                                .MainWindow_Statusbar_Font.Style = nValue

                            Case "MAINWINDOW_COLUMN_VISIBLES_ITEMS_NAME"
                                ' The first column name replaces the ten default columns. Example:
                                ' two columns read as Name, Width, Align twice give i = 0 for the
                                ' first three lines and then i = 1, for an array length of 2.
                                ' Without an Align line, i does not advance and the next Name
                                ' overwrites the same slot.
                                If i = 0 Then
                                    i = 0
                                    ReDim .MainWindow_Column_Visibles(0)
                                Else
                                    ReDim Preserve .MainWindow_Column_Visibles(i)
                                End If
                                .MainWindow_Column_Visibles(i).Name = strValue
                            Case "MAINWINDOW_COLUMN_VISIBLES_ITEMS_WIDTH"
                                .MainWindow_Column_Visibles(i).Width = nValue
                            Case "MAINWINDOW_COLUMN_VISIBLES_ITEMS_ALIGN"
                                .MainWindow_Column_Visibles(i).Align = nValue
                                ' Only the Align line advances to the next column, so the saver
                                ' must keep writing Align last for each column.
                                i += 1

                            Case "MAINWINDOW_COLUMN_SORT_KEY"
                                .MainWindow_Column_Sort_Key = strValue
                            Case "MAINWINDOW_COLUMN_SORT_ORDER"
                                .MainWindow_Column_Sort_Order = nValue

                            Case "MAINWINDOW_AUTOSHOW"
                                .MainWindow_AutoShow = bValue
                            Case "MAILCHECK_AUTO"
                                .MailCheck_Auto = bValue
                            Case "MAILCHECK_INTERVAL"
                                .MailCheck_Interval = nValue

                            Case "STARTUP_MINIMIZED"
                                .Startup_Minimized = bValue

                            Case "STARTUP_MAILCHECK"
                                .Startup_MailCheck = bValue

                            Case "NOTIFYWINDOW_AUTOSHOW"
                                .NotifyWindow_AutoShow = bValue
                            Case "NOTIFYWINDOW_SNAPSCREEN"
                                .NotifyWindow_SnapScreen = nValue
                            Case "NOTIFYWINDOW_USEAUTOHIDEEN"
                                .NotifyWindow_UseAutoHideen = bValue
                            Case "NOTIFYWINDOW_WAITTIME"
                                .NotifyWindow_WaitTime = nValue
                            Case "NOTIFYWINDOW_BACKGROUNDIMAGE"
                                .NotifyWindow_BackgroundImage = strValue
                            Case "NOTIFYWINDOW_SHOWEFFECT"
                                .NotifyWindow_ShowEffect = nValue

                            Case "NOTIFYWINDOW_USETRANSPARENCYCOLOR"
                                .NotifyWindow_UseTransparencyColor = bValue
                            Case "NOTIFYWINDOW_TRANSPARENCYCOLOR"
                                .NotifyWindow_TransparencyColor = nValue
                            Case "NOTIFYWINDOW_BORDERSTYLE"
                                .NotifyWindow_BorderStyle = nValue

                            Case "SOUND_PLAY"
                                .Sound_Play = bValue
                            Case "SOUND_USENEWMAIL"
                                .Sound_UseNewMail = bValue
                            Case "SOUND_NEWMAIL"
                                .Sound_NewMail = strValue
                            Case "ICON_WAITING"
                                .Icon_Waiting = strValue
                            Case "ICON_COMMUNICATION"
                                .Icon_Communication = strValue
                            Case "ICON_NEWMAIL"
                                .Icon_NewMail = strValue
                            Case "ICON_MAILLIST_NEWMAIL"
                                .Icon_MailList_NewMail = strValue
                            Case "ICON_MAILLIST_ATTACHMENT"
                                .Icon_MailList_Attachment = strValue
                            Case "ICON_MAILLIST_PRIORITY"
                                .Icon_MailList_Priority = strValue

                            Case "PREVIEWWINDOW_SAVEBOUNDS"
                                .PreviewWindow_SaveBounds = bValue
                            Case "PREVIEWWINDOW_BOUNDS_LEFT"
                                .PreviewWindow_Bounds.Left = nValue
                            Case "PREVIEWWINDOW_BOUNDS_TOP"
                                .PreviewWindow_Bounds.Top = nValue
                            Case "PREVIEWWINDOW_BOUNDS_WIDTH"
                                .PreviewWindow_Bounds.Width = nValue
                            Case "PREVIEWWINDOW_BOUNDS_HEIGHT"
                                .PreviewWindow_Bounds.Height = nValue
                            Case "PREVIEWWINDOW_STYLE"
                                .PreviewWindow_Style = nValue
                            Case "PREVIEWWINDOW_FONT_FACENAME"
                                .PreviewWindow_Font.FaceName = strValue
                            Case "PREVIEWWINDOW_FONT_SIZE"
                                .PreviewWindow_Font.Size = fValue
                            Case "PREVIEWWINDOW_FONT_STYLE"
                                .PreviewWindow_Font.Style = nValue
                            Case "PREVIEWWINDOW_UNFIXED_FONTNAME"
                                .PreviewWindow_UnFixed_FontName = strValue
                            Case "PREVIEWWINDOW_USEFIXEDFONT"
                                .PreviewWindow_UseFixedFont = bValue
                            Case "PREVIEWWINDOW_TEXT_COLOR"
                                .PreviewWindow_Text_Color = nValue
                            Case "PREVIEWWINDOW_BACK_COLOR"
                                .PreviewWindow_Back_Color = nValue
                            Case "PREVIEWWINDOW_FONT_HEIGHTLIGHT"
                                .PreviewWindow_Font_HeightLight = bValue
                            Case "PREVIEWWINDOW_ATTACHMENTS_AUTOSHOWIMAGE"
                                .PreviewWindow_Attachments_AutoShowImage = bValue
                            Case "PREVIEWWINDOW_OVERLAPTEXT"
                                .PreviewWindow_OverlapText = bValue
                            Case "PREVIEWWINDOW_VIRUSFILESHOWMESSAGE"
                                .PreviewWindow_VirusFileShowMessage = bValue
                            ' The file key "Logger_Output" differs from the field name
                            ' Logger_POP_OutputFile; the saver uses the same key, so renaming one
                            ' side means renaming the other.
                            Case "LOGGER_OUTPUT"
                                .Logger_POP_OutputFile = bValue

                            Case "NOTIFYLED_USE"
                                .NotifyLED_Use = bValue
                            Case "NOTIFYLED_PATTERN"
                                .NotifyLED_Pattern = nValue

                            Case "NOTIFYBALLOON_USE"
                                .NotifyBalloon_Use = bValue
                            Case "NOTIFYBALLOON_FIRSTMESSAGE"
                                .NotifyBalloon_FirstMessage = bValue
                            Case "IGNORE_AUTODELETEMAIL"
                                .Ignore_AutoDeleteMail = bValue

                            Case "IGNORE_AUTODELETEMAIL_DELAYDAYS"
                                .Ignore_AutoDeleteMail_DelayDays = nValue
                            Case "MAILER_CUSTOMPATH"
                                .Mailer_CustomPath = strValue
                            Case "MAILER_SHELLANDCLOSE"
                                .Mailer_ShellAndClose = bValue
                            Case "CREATEDSHORTCUTFILEVERSION"
                                .CreatedShortcutFileVersion = fValue
                            Case "DELETEMAILTOMAILCHECK"
                                .DeleteMailToMailCheck = bValue
                        End Select
                    Catch
                    End Try
                End If
            Next
        End With
    End Sub

    ''' <summary>
    ''' Writes every field of g_AppSettings as one key per line to app-settings.dat, and ignores the
    ''' write result. The keys must match the upper-cased cases in LoadSettings_Version2. The order
    ''' of repeated keys matters, because the loader fills the lists by position.
    ''' </summary>
    Public Sub SaveSettings_Version2()
        Dim strLine As String
        strLine = ""

        Dim j As Integer
        With g_AppSettings
            ' A Single such as 2.0 is concatenated as "2", and CSng reads it back as 2.0.
            AddKeyValueLine(strLine, "Version", .Version)
            AddKeyValueLine(strLine, "MainWindow_SaveBounds", .MainWindow_SaveBounds)
            AddKeyValueLine(strLine, "MainWindow_Bounds_Left", .MainWindow_Bounds.Left)
            AddKeyValueLine(strLine, "MainWindow_Bounds_Top", .MainWindow_Bounds.Top)
            AddKeyValueLine(strLine, "MainWindow_Bounds_Width", .MainWindow_Bounds.Width)
            AddKeyValueLine(strLine, "MainWindow_Bounds_Height", .MainWindow_Bounds.Height)
            AddKeyValueLine(strLine, "MainWindow_Style", .MainWindow_Style)

            AddKeyValueLine(strLine, "MainWindow_MailList_Font_FaceName", .MainWindow_MailList_Font.FaceName)
            AddKeyValueLine(strLine, "MainWindow_MailList_Font_Size", .MainWindow_MailList_Font.Size)
            AddKeyValueLine(strLine, "MainWindow_MailList_Font_Style", .MainWindow_MailList_Font.Style)
            AddKeyValueLine(strLine, "MainWindow_MailList_Text_Color", .MainWindow_MailList_Text_Color)
            AddKeyValueLine(strLine, "MainWindow_MailList_Back_Color", .MainWindow_MailList_Back_Color)
            AddKeyValueLine(strLine, "MainWindow_MailList_UseBackgroundImage", .MainWindow_MailList_UseBackgroundImage)
            AddKeyValueLine(strLine, "MainWindow_MailList_BackgroundImage", .MainWindow_MailList_BackgroundImage)
            AddKeyValueLine(strLine, "MainWindow_MailList_Back_Alpha", .MainWindow_MailList_Back_Alpha)

            AddKeyValueLine(strLine, "MainWindow_Log_Font_FaceName", .MainWindow_Log_Font.FaceName)
            AddKeyValueLine(strLine, "MainWindow_Log_Font_Size", .MainWindow_Log_Font.Size)
            AddKeyValueLine(strLine, "MainWindow_Log_Font_Style", .MainWindow_Log_Font.Style)
            AddKeyValueLine(strLine, "MainWindow_Log_Text_Color", .MainWindow_Log_Text_Color)
            AddKeyValueLine(strLine, "MainWindow_Log_Back_Color", .MainWindow_Log_Back_Color)

            AddKeyValueLine(strLine, "MainWindow_Tab_Font_FaceName", .MainWindow_Tab_Font.FaceName)
            AddKeyValueLine(strLine, "MainWindow_Tab_Font_Size", .MainWindow_Tab_Font.Size)
            AddKeyValueLine(strLine, "MainWindow_Tab_Font_Style", .MainWindow_Tab_Font.Style)
            AddKeyValueLine(strLine, "MainWindow_Tab_Text_Color", .MainWindow_Tab_Text_Color)
            AddKeyValueLine(strLine, "MainWindow_Tab_Back_Color", .MainWindow_Tab_Back_Color)

            AddKeyValueLine(strLine, "MainWindow_TopMost", .MainWindow_TopMost)
            AddKeyValueLine(strLine, "MainWindow_SnapOnScreenEdge", .MainWindow_SnapOnScreenEdge)

            AddKeyValueLine(strLine, "MainWindow_Toolbar_Visible", .MainWindow_Toolbar_Visible)
            AddKeyValueLine(strLine, "MainWindow_Toolbar_Text_Visible", .MainWindow_Toolbar_Text_Visible)
            ' With no buttons, no lines are written, and on load the toolbar array keeps whatever
            ' it held before loading.
            If Not .MainWindow_Toolbar_Buttons Is Nothing Then
                For j = 0 To .MainWindow_Toolbar_Buttons.Length - 1
                    AddKeyValueLine(strLine, "MainWindow_Toolbar_Buttons_Items", .MainWindow_Toolbar_Buttons(j))
                Next
            End If

            AddKeyValueLine(strLine, "MainWindow_Statusbar_Text_Color", .MainWindow_Statusbar_Text_Color)
            AddKeyValueLine(strLine, "MainWindow_Statusbar_Back_Color", .MainWindow_Statusbar_Back_Color)
            AddKeyValueLine(strLine, "MainWindow_Statusbar_Visible", .MainWindow_Statusbar_Visible)

            AddKeyValueLine(strLine, "MainWindow_Statusbar_Font_FaceName", .MainWindow_Statusbar_Font.FaceName)
            AddKeyValueLine(strLine, "MainWindow_Statusbar_Font_Size", .MainWindow_Statusbar_Font.Size)
            AddKeyValueLine(strLine, "MainWindow_Statusbar_Font_Style", .MainWindow_Statusbar_Font.Style)

            If Not .MainWindow_Column_Visibles Is Nothing Then
                For j = 0 To .MainWindow_Column_Visibles.Length - 1
                    ' The Name, Width, Align order per column is what the loader's index handling
                    ' expects; Align must come last.
                    AddKeyValueLine(strLine, "MainWindow_Column_Visibles_Items_Name", .MainWindow_Column_Visibles(j).Name)
                    AddKeyValueLine(strLine, "MainWindow_Column_Visibles_Items_Width", .MainWindow_Column_Visibles(j).Width)
                    AddKeyValueLine(strLine, "MainWindow_Column_Visibles_Items_Align", .MainWindow_Column_Visibles(j).Align)
                Next
            End If

            AddKeyValueLine(strLine, "MainWindow_Column_Sort_Key", .MainWindow_Column_Sort_Key)
            AddKeyValueLine(strLine, "MainWindow_Column_Sort_Order", .MainWindow_Column_Sort_Order)

            AddKeyValueLine(strLine, "MainWindow_AutoShow", .MainWindow_AutoShow)
            AddKeyValueLine(strLine, "MailCheck_Auto", .MailCheck_Auto)
            AddKeyValueLine(strLine, "MailCheck_Interval", .MailCheck_Interval)

            AddKeyValueLine(strLine, "Startup_Minimized", .Startup_Minimized)
            AddKeyValueLine(strLine, "Startup_MailCheck", .Startup_MailCheck)

            AddKeyValueLine(strLine, "NotifyWindow_AutoShow", .NotifyWindow_AutoShow)
            AddKeyValueLine(strLine, "NotifyWindow_SnapScreen", .NotifyWindow_SnapScreen)
            AddKeyValueLine(strLine, "NotifyWindow_UseAutoHideen", .NotifyWindow_UseAutoHideen)
            AddKeyValueLine(strLine, "NotifyWindow_WaitTime", .NotifyWindow_WaitTime)
            AddKeyValueLine(strLine, "NotifyWindow_BackgroundImage", .NotifyWindow_BackgroundImage)
            AddKeyValueLine(strLine, "NotifyWindow_ShowEffect", .NotifyWindow_ShowEffect)
            AddKeyValueLine(strLine, "NotifyWindow_UseTransparencyColor", .NotifyWindow_UseTransparencyColor)
            AddKeyValueLine(strLine, "NotifyWindow_TransparencyColor", .NotifyWindow_TransparencyColor)
            AddKeyValueLine(strLine, "NotifyWindow_BorderStyle", .NotifyWindow_BorderStyle)

            AddKeyValueLine(strLine, "Sound_Play", .Sound_Play)
            AddKeyValueLine(strLine, "Sound_UseNewMail", .Sound_UseNewMail)
            AddKeyValueLine(strLine, "Sound_NewMail", .Sound_NewMail)
            AddKeyValueLine(strLine, "Icon_Waiting", .Icon_Waiting)
            AddKeyValueLine(strLine, "Icon_Communication", .Icon_Communication)
            AddKeyValueLine(strLine, "Icon_NewMail", .Icon_NewMail)
            AddKeyValueLine(strLine, "Icon_MailList_NewMail", .Icon_MailList_NewMail)
            AddKeyValueLine(strLine, "Icon_MailList_Attachment", .Icon_MailList_Attachment)
            AddKeyValueLine(strLine, "Icon_MailList_Priority", .Icon_MailList_Priority)

            AddKeyValueLine(strLine, "PreviewWindow_SaveBounds", .PreviewWindow_SaveBounds)
            AddKeyValueLine(strLine, "PreviewWindow_Bounds_Left", .PreviewWindow_Bounds.Left)
            AddKeyValueLine(strLine, "PreviewWindow_Bounds_Top", .PreviewWindow_Bounds.Top)
            AddKeyValueLine(strLine, "PreviewWindow_Bounds_Width", .PreviewWindow_Bounds.Width)
            AddKeyValueLine(strLine, "PreviewWindow_Bounds_Height", .PreviewWindow_Bounds.Height)
            AddKeyValueLine(strLine, "PreviewWindow_Style", .PreviewWindow_Style)
            AddKeyValueLine(strLine, "PreviewWindow_Font_FaceName", .PreviewWindow_Font.FaceName)
            AddKeyValueLine(strLine, "PreviewWindow_Font_Size", .PreviewWindow_Font.Size)
            AddKeyValueLine(strLine, "PreviewWindow_Font_Style", .PreviewWindow_Font.Style)
            AddKeyValueLine(strLine, "PreviewWindow_UnFixed_FontName", .PreviewWindow_UnFixed_FontName)
            AddKeyValueLine(strLine, "PreviewWindow_UseFixedFont", .PreviewWindow_UseFixedFont)
            AddKeyValueLine(strLine, "PreviewWindow_Text_Color", .PreviewWindow_Text_Color)
            AddKeyValueLine(strLine, "PreviewWindow_Back_Color", .PreviewWindow_Back_Color)
            AddKeyValueLine(strLine, "PreviewWindow_Font_HeightLight", .PreviewWindow_Font_HeightLight)
            AddKeyValueLine(strLine, "PreviewWindow_Attachments_AutoShowImage", .PreviewWindow_Attachments_AutoShowImage)
            AddKeyValueLine(strLine, "PreviewWindow_OverlapText", .PreviewWindow_OverlapText)
            AddKeyValueLine(strLine, "PreviewWindow_VirusFileShowMessage", .PreviewWindow_VirusFileShowMessage)

            AddKeyValueLine(strLine, "Logger_Output", .Logger_POP_OutputFile)

            AddKeyValueLine(strLine, "NotifyLED_Use", .NotifyLED_Use)
            AddKeyValueLine(strLine, "NotifyLED_Pattern", .NotifyLED_Pattern)

            AddKeyValueLine(strLine, "NotifyBalloon_Use", .NotifyBalloon_Use)
            AddKeyValueLine(strLine, "NotifyBalloon_FirstMessage", .NotifyBalloon_FirstMessage)
            AddKeyValueLine(strLine, "Ignore_AutoDeleteMail", .Ignore_AutoDeleteMail)
            AddKeyValueLine(strLine, "Ignore_AutoDeleteMail_DelayDays", .Ignore_AutoDeleteMail_DelayDays)

            AddKeyValueLine(strLine, "Mailer_CustomPath", .Mailer_CustomPath)
            AddKeyValueLine(strLine, "Mailer_ShellAndClose", .Mailer_ShellAndClose)

            AddKeyValueLine(strLine, "CreatedShortcutFileVersion", .CreatedShortcutFileVersion)

            AddKeyValueLine(strLine, "DeleteMailToMailCheck", .DeleteMailToMailCheck)


        End With
        WriteFile("app-settings.dat", strLine)
    End Sub

    ''' <summary>
    ''' Appends "key=value" and a CRLF to strDest, with the value converted by the &amp; operator;
    ''' for example ("Name", "Work") appends "Name=Work". Booleans become "True" or "False", and
    ''' Nothing becomes an empty value. A value containing a line break would split into separate
    ''' lines on load.
    ''' </summary>
    Public Sub AddKeyValueLine(ByRef strDest As String, ByVal strSrc As String, ByVal oSrc2 As Object)
        strDest &= strSrc & "=" & oSrc2 & vbNewLine
    End Sub


    ''' <summary>
    ''' Replaces the whole file, since append is False, and writes it as Shift_JIS. Returns True
    ''' only after Close succeeds; any exception gives the default False.
    ''' </summary>
    Public Function WriteFile(ByVal strFilePath As String, ByVal strText As String) As Boolean
        Dim sr As StreamWriter
        Try
            ' Characters that Shift_JIS cannot encode are replaced during the write, so they do
            ' not read back unchanged.
            sr = New StreamWriter(strFilePath, False, System.Text.Encoding.GetEncoding("SHIFT_JIS"))
            sr.Write(strText)
            sr.Close()
            WriteFile = True
        Catch
        End Try
    End Function

    ''' <summary>
    ''' On success the whole file is returned through ret_Text and the result is True. On failure
    ''' ret_Text is left untouched and the result is False. The callers here ignore the result and
    ''' pass an unset string, so a missing file leaves them with Nothing.
    ''' </summary>
    Public Function ReadFile(ByVal strFilePath As String, ByRef ret_Text As String) As Boolean
        Try
            Dim myStreamReader As _
              New StreamReader(strFilePath, System.Text.Encoding.GetEncoding("SHIFT_JIS"))
            ret_Text = myStreamReader.ReadToEnd()
            myStreamReader.Close()
            ReadFile = True
        Catch
        End Try
    End Function

    ''' <summary>
    ''' Joins the non-zero hours, minutes and seconds with Japanese unit suffixes. Example: 3725
    ''' gives "1時間2分5秒", and 3600 gives "1時間". Zero gives "なし". A negative input gives "", because
    ''' every part is 0 but nSecond is not 0.
    ''' </summary>
    Public Function ConvSecondToTimeString(ByVal nSecond As Integer) As String
        Dim nSecs() As Integer
        nSecs = ConvSecondToTimeIntegers(nSecond)

        Dim strTime As String
        strTime = ""
        If nSecs(0) > 0 Then
            strTime &= CStr(nSecs(0)) & "時間"
        End If
        If nSecs(1) > 0 Then
            strTime &= CStr(nSecs(1)) & "分"
        End If
        If nSecs(2) > 0 Then
            strTime &= CStr(nSecs(2)) & "秒"
        End If
        If nSecond = 0 Then strTime = "なし"

        Return strTime
    End Function
    ''' <summary>
    ''' Returns {hours, minutes, seconds}, with hours unbounded. Example for 3725: Fix(3725 / 3600)
    ''' = 1, (3725 Mod 3600) \ 60 = 125 \ 60 = 2, and 3725 Mod 60 = 5. Input of 0 or less returns
    ''' {0, 0, 0}.
    ''' </summary>
    Public Function ConvSecondToTimeIntegers(ByVal nSecond As Integer) As Integer()
        Dim nSecs(2) As Integer
        If nSecond <= 0 Then Return nSecs

        Dim nHour As Integer
        Dim nMinutes As Integer
        Dim nSecs_tmp As Integer
        nHour = Fix(nSecond / 3600)
        nMinutes = (nSecond Mod 3600) \ 60
        nSecs_tmp = (nSecond Mod 60)

        If nHour > 0 Then
            nSecs(0) = nHour
        End If
        If nMinutes > 0 Then
            nSecs(1) = nMinutes
        End If
        If nSecs_tmp > 0 Then
            nSecs(2) = nSecs_tmp
        End If

        Return nSecs
    End Function

    ''' <summary>
    ''' Linear search of g_Columns for the key. It returns the display name and, through the
    ''' optional nAlign, that column's alignment. When the key is absent it returns "" with Left
    ''' alignment. DefaultSetting calls it without nAlign, so only the name is used there.
    ''' </summary>
    Public Function ConvColumn_KeyToName(ByVal strKey As String, Optional ByRef nAlign As System.Windows.Forms.HorizontalAlignment = System.Windows.Forms.HorizontalAlignment.Left) As String
        Dim i As Integer
        nAlign = HorizontalAlignment.Left
        For i = 0 To g_Columns.Length - 1
            If g_Columns(i).Key = strKey Then
                nAlign = g_Columns(i).Align
                Return g_Columns(i).Name
            End If
        Next
        Return ""
    End Function
    ''' <summary>
    ''' Reverse lookup by display name; with duplicate names the first column in g_Columns wins, and
    ''' an unknown name gives "".
    ''' </summary>
    Public Function ConvColumn_NameToKey(ByVal strName As String) As String
        Dim i As Integer
        For i = 0 To g_Columns.Length - 1
            If g_Columns(i).Name = strName Then
                Return g_Columns(i).Key
            End If
        Next
        Return ""
    End Function
End Module
