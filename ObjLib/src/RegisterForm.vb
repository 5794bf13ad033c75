Imports System.IO
Imports System.Net
Imports System.Runtime.Serialization.Formatters.Binary

Partial Public Class RegisterForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set to True only once the server has accepted a new registration in the activation handler.
    ''' </summary>
    Dim registration_successfull As Boolean = False
    ''' <summary>
    ''' Holds the second token of a successful registration reply. CreateEvaluationStructure copies
    ''' it into LicensePeriod, and the load handler adds that many months to the registration date.
    ''' </summary>
    Dim licence_period As Integer
    Public Sub New()

        ' The base form is built first. InitializeComponent then creates the controls that the
        ' load and click handlers read.
        MyBase.New()
        Me.InitializeComponent()

    End Sub
    ''' <summary>
    ''' Handles both activation paths, chosen by the button caption that the load handler sets. A
    ''' caption equal to GetStr("146") means a licence ID is already stored, so the server is asked
    ''' about the existing licence. Any other caption starts a new registration. The form closes at
    ''' the end on every path, including when the user answers No.
    ''' </summary>
    Private Sub ActivateBTN(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnActivate.Click
        If btnActivate.Text = Class1.GetStr("146") Then 'güncelemek istiyorsa
            Dim response As DialogResult
            ' Button2 is the default button, so pressing Enter answers No and nothing is sent.
            response = MessageBox.Show(Class1.GetStr("201"), "ObjLib", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2)
            If response = System.Windows.Forms.DialogResult.Yes Then 'kabul ediyorsa
                ' Product, licence ID and PC value come straight from the form fields. The version
                ' is the fixed text "3", and check=1 marks this as a query about an existing
                ' licence.
                Dim reqstr As String = "http://licence.example/check.php?product=" & cmbProduct.Text & "&version=" & "3" & "&guid=" & txtGUID.Text & "&pc=" & txtPC.Text & "&check=1"
                Dim gelenstr As String = GetWebResponse(reqstr)
                ' Only a reply containing "HAYIR" resets the licence. Any other reply, including
                ' the empty string GetWebResponse returns on failure, changes nothing before the
                ' form closes.
                If gelenstr.Contains("HAYIR") Then
                    MsgBox(Class1.GetStr("213"), , "Registro")
                    ' Builds a blank entry: empty strings, and a 1900-01-01 start and registration
                    ' date, which the load handler later treats as unregistered because the
                    ' licence ID is empty.
                    Dim EVS As New EvaluationStructure

                    EVS.UrunAdi = String.Empty
                    EVS.user_PC = String.Empty
                    EVS.DemoStartDate = New Date(1900, 1, 1)
                    EVS.DemoLastCheckDate = Now
                    EVS.DemoCheckCount = 0
                    EVS.KeyStr = String.Empty
                    EVS.UrunAdi = String.Empty
                    EVS.user_GUID = String.Empty
                    EVS.user_PC = String.Empty
                    EVS.reg_date = New Date(1900, 1, 1)

                    ' Clearing before the single Add leaves the collection holding exactly this
                    ' blank entry, which is what gets serialized below.
                    EvaluationStructureCollection.Clear()
                    EvaluationStructureCollection.Add(EVS)

                    EVS = Nothing

                    ' SaveSetting stores the flag under the application's registry settings for
                    ' this program name. 0 marks the machine as unregistered.
                    SaveSetting("ObjLib", "Licence", "Registered", 0)

                    ' The folder is created first so that the FileStream below can open
                    ' licence.dat in it.
                    If Not System.IO.Directory.Exists(System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\ObjLib\") Then
                        System.IO.Directory.CreateDirectory(System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\ObjLib\")
                    End If

                    Dim pathAppDataCommon As System.String = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
                    pathAppDataCommon = pathAppDataCommon & "\ObjLib\"
                    ' File.Delete does not throw when the file is absent, so the first run on a
                    ' machine passes this step.
                    System.IO.File.Delete(pathAppDataCommon & "licence.dat")
                    Dim binFormatter As New BinaryFormatter
                    Dim mStream As New FileStream(pathAppDataCommon & "licence.dat", FileMode.Create, FileAccess.Write, FileShare.None)
                    ' The whole collection is written with BinaryFormatter, so whatever reads
                    ' licence.dat back must deserialize the same collection type.
                    binFormatter.Serialize(mStream, EvaluationStructureCollection)
                    mStream.Close()

                    Me.Close()
                End If

            End If


        Else
            'newreg yap
            Dim reqstr As String = "http://licence.example/register.php?product=" & cmbProduct.Text & "&version=" & "3" & "&guid=" & txtGUID.Text & "&pc=" & txtPC.Text & "&date=" & Year(Now) & "-" & Month(Now) & "-" & Microsoft.VisualBasic.Day(Now) & "&end=1"
            ' The new-registration request adds today's date as year-month-day without zero
            ' padding, for example 5 for May.
            Dim gelenstr As String = GetWebResponse(reqstr)

            ' A licence ID is 36 characters long, so a shorter reply cannot hold one and is
            ' treated as a failed registration.
            If gelenstr.Length >= 36 Then ' form guid boyu 36 karakter
                Dim str3 As String = Trim(Replace(gelenstr, vbCr, String.Empty))
                ' Line feeds are removed and the reply is split on spaces. A reply "<36-character
                ' ID> 12 Y-M-D" gives three tokens: the ID, a period of 12, and the registration
                ' date.
                Dim str3guid() As String = Trim(Replace(gelenstr, vbLf, String.Empty)).Split(" "c)


                If str3guid(0).Length = 36 Then
                    ' The token is converted implicitly, so a non-numeric period throws here, and
                    ' this handler has no catch.
                    licence_period = str3guid(1)
                    Me.registration_successfull = True


                    MessageBox.Show(Class1.GetStr("202"))

                    ' 1 marks the machine as registered, the value the reset path above sets back
                    ' to 0.
                    SaveSetting("ObjLib", "Licence", "Registered", 1)
                    ' Replaces the collection with an entry built from the form fields and the
                    ' period just parsed. That method also calls Me.Close, yet this handler keeps
                    ' running and finishes the save below.
                    CreateEvaluationStructure()


                    ' When a third token with dashes exists, the server's registration date
                    ' replaces the local Now that CreateEvaluationStructure stored. A reply with
                    ' only two tokens throws at this index.
                    If str3guid(2).Contains("-") Then
                        Dim reg_d() As String = str3guid(2).Split("-"c)
                        Dim evs As EvaluationStructure = EvaluationStructureCollection(1)
                        ' The year, month and day strings are converted implicitly to the Date
                        ' constructor's integers. "2x-1-1" would throw.
                        evs.reg_date = New Date(reg_d(0), reg_d(1), reg_d(2))
                        EvaluationStructureCollection.Clear()
                        EvaluationStructureCollection.Add(evs)
                    End If

                    If Not System.IO.Directory.Exists(System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\ObjLib\") Then
                        System.IO.Directory.CreateDirectory(System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\ObjLib\")
                    End If

                    Dim pathAppDataCommon As System.String = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
                    pathAppDataCommon = pathAppDataCommon & "\ObjLib\"
                    System.IO.File.Delete(pathAppDataCommon & "licence.dat")
                    Dim binFormatter As New BinaryFormatter
                    Dim mStream As New FileStream(pathAppDataCommon & "licence.dat", FileMode.Create, FileAccess.Write, FileShare.None)
                    binFormatter.Serialize(mStream, EvaluationStructureCollection)
                    mStream.Close()


                    Me.Close()
                Else
                    MsgBox(Class1.GetStr("203"), , "Registro")
                End If
            Else
                ' Replies shorter than 36 characters, including the empty string returned after a
                ' network error, show the same failure message as a bad ID token.
                MsgBox(Class1.GetStr("203"), , "Registro")
            End If

        End If
        Me.Close()
    End Sub
    ''' <summary>
    ''' Packs the stored entry into a list with fixed positions. Callers rely on those positions,
    ''' for example the double-click handler reads index 1 as the licence ID and index 2 as the PC
    ''' value.
    ''' </summary>
    Public Function GetRegisterInfo() As ArrayList
        Dim EVS As EvaluationStructure = EvaluationStructureCollection(1)

        Dim bilgiarray As New ArrayList
        bilgiarray.Add(EVS.UrunAdi)             '0
        bilgiarray.Add(EVS.user_GUID)           '1
        bilgiarray.Add(EVS.user_PC)             '2

        bilgiarray.Add(EVS.LastCheck)           '3
        bilgiarray.Add(EVS.CheckCount)          '4
        bilgiarray.Add(EVS.reg_date)            '5
        bilgiarray.Add(EVS.LicensePeriod)       '6

        bilgiarray.Add(EVS.DemoStartDate)       '7
        bilgiarray.Add(EVS.DemoLastCheckDate)   '8
        bilgiarray.Add(EVS.DemoCheckCount)      '9

        Return bilgiarray
    End Function
    ''' <summary>
    ''' Asks the licence endpoint about the ID and PC at positions 1 and 2 of a GetRegisterInfo
    ''' list. Any failure returns an empty string without the message box GetWebResponse shows. The
    ''' product name comes from the assembly info, not the combo box.
    ''' </summary>
    Public Function GetLicenceDateFromServer(ByVal bilgiarray As ArrayList) As String
        Try
            Dim reqstr As String = "http://licence.example/licence.php?product=" & My.Application.Info.ProductName & "&version=" & "3" & "&guid=" & bilgiarray(1) & "&"c & "pc=" & bilgiarray(2) & "&"c

            Dim request As WebRequest = WebRequest.Create(reqstr)
            request.Credentials = CredentialCache.DefaultCredentials
            Dim response As WebResponse = request.GetResponse()
            Dim dataStream As System.IO.Stream = response.GetResponseStream()
            Dim reader As New StreamReader(dataStream)
            Dim responseFromServer As String = reader.ReadToEnd()
            reader.Close()
            response.Close()
            Return responseFromServer
        Catch ex As Exception
            Return String.Empty
        End Try

    End Function
    ''' <summary>
    ''' Sends the same demo request as SetDemoStartRegister, with an empty licence ID and the
    ''' GetModherBoard value as PC. It returns the raw reply, or an empty string on any exception.
    ''' </summary>
    Public Function GetDemoDateFromServer() As String
        Try
            Dim modherboardID As String = GetModherBoard()
            Dim reqstr As String = "http://licence.example/demo.php?product=" & My.Application.Info.ProductName & "&version=" & "3" & "&guid=" & "&pc=" & modherboardID & "&end=1"
            Dim request As WebRequest = WebRequest.Create(reqstr)
            request.Credentials = CredentialCache.DefaultCredentials
            Dim response As WebResponse = request.GetResponse()
            Dim dataStream As System.IO.Stream = response.GetResponseStream()
            Dim reader As New StreamReader(dataStream)
            Dim responseFromServer As String = reader.ReadToEnd()
            reader.Close()
            response.Close()
            Return responseFromServer
        Catch ex As Exception
            Return String.Empty
        End Try

    End Function
    ''' <summary>
    ''' Registers or checks the demo period with the server and updates the main form. It returns
    ''' True while the demo may run and False when it has ended or the reply is unrecognized. An
    ''' empty reply from a failed request falls through to False.
    ''' </summary>
    Public Function SetDemoStartRegister() As Boolean
        Dim modherboardID As String = GetModherBoard()
        Dim reqstr As String = "http://licence.example/demo.php?product=" & My.Application.Info.ProductName & "&version=" & "3" & "&guid=" & "&pc=" & modherboardID & "&end=1"

        Dim gelenstr As String = GetWebResponse(reqstr)


        If gelenstr.Contains("EVET") Then
            Dim str3 As String = Trim(Replace(gelenstr, vbCr, String.Empty))
            ' For an "EVET" reply, tokens 1 and 2 are read as year-month-day dates: the demo
            ' registration date and the demo expiration date.
            Dim str3guid() As String = Trim(Replace(gelenstr, vbLf, String.Empty)).Split(" "c)


            Dim demo_registration_time As New Date(Split(str3guid(1), "-")(0), Split(str3guid(1), "-")(1), Split(str3guid(1), "-")(2))
            Dim demo_expiration_time As New Date(Split(str3guid(2), "-")(0), Split(str3guid(2), "-")(1), Split(str3guid(2), "-")(2))

            Dim DemoPeriodAsDay As Integer = 31
            ' The end is 31 days after the expiration date. If registration and expiration fall on
            ' the same day, the remaining count is 31. It goes negative only when registration
            ' lies more than 31 days after expiration.
            Dim EndDate As Date = DateAdd(DateInterval.Day, DemoPeriodAsDay, demo_expiration_time)


            Dim licence_remain_time As Long = DateDiff(DateInterval.Day, demo_registration_time, EndDate)
            ActiveMainform1.ÖğeLicenceInfoRemainDays.Text = licence_remain_time.ToString

            If licence_remain_time < 0 Then
                ActiveMainform1.ÖğeKisaSüreDemo.Text = Class1.GetStr("220")
                ActiveMainform1.ÖğeKisaDemoSüresi.Visible = False  '' kısa demo kayıt butonunu göster
                ActiveMainform1.PanelDemo.Height = 15
                ActiveMainform1.PanelDemo.Width = ActiveMainform1.PanelLicence.Width - 30

                ' When the demo has ended, a new entry replaces the old one. It keeps the
                ' counters, key, period and registration info, stamps the check time as now, and
                ' stores the expiration date as the demo start.
                Dim EVS As EvaluationStructure = EvaluationStructureCollection(1)

                Dim EVS2 As New EvaluationStructure

                EVS2.UrunAdi = My.Application.Info.ProductName
                EVS2.user_PC = modherboardID
                EVS2.DemoCheckCount = EVS.DemoCheckCount
                EVS2.CheckCount = EVS.CheckCount
                EVS2.DemoLastCheckDate = Now
                EVS2.DemoStartDate = demo_expiration_time
                EVS2.KeyStr = EVS.KeyStr
                EVS2.LastCheck = EVS.LastCheck
                EVS2.LicensePeriod = EVS.LicensePeriod
                EVS2.RegInf1 = EVS.RegInf1
                EVS2.RegInf2 = EVS.RegInf2

                EvaluationStructureCollection.Clear()
                EvaluationStructureCollection.Add(EVS2)
                EVS2 = Nothing

                '' demo remain time
                ActiveMainform1.ÖğeLicenceInfoRemainDays.Text = licence_remain_time

                ' The main form is rearranged for the ended-demo state before False is returned.
                ActiveMainform1.ModBarı()
                ActiveMainform1.RibbonTamEkran()
                Return False
            Else
                ' While the demo is still valid, the stored entry takes the server's two dates and
                ' its demo check counter resets to 0.
                Dim EVS As EvaluationStructure = EvaluationStructureCollection(1)

                EVS.DemoLastCheckDate = demo_registration_time
                EVS.DemoStartDate = demo_expiration_time
                EVS.DemoCheckCount = 0
                EvaluationStructureCollection.Clear()
                EvaluationStructureCollection.Add(EVS)

                Return True
            End If
        Else
            If gelenstr.Contains("YOK") Then
                Dim str3 As String = Trim(Replace(gelenstr, vbCr, String.Empty))
                Dim str3guid() As String = Trim(Replace(gelenstr, vbLf, String.Empty)).Split(" "c)

                ' A reply whose first token is exactly "YOK" starts a new local demo entry at Now
                ' with a zero counter. The same text elsewhere in the reply is not enough.
                If str3guid(0) = "YOK" Then
                    Dim EVS As New EvaluationStructure
                    EVS.UrunAdi = My.Application.Info.ProductName
                    EVS.user_PC = modherboardID
                    EVS.DemoStartDate = Now
                    EVS.DemoLastCheckDate = Now
                    EVS.DemoCheckCount = 0
                    EVS.KeyStr = String.Empty
                    EvaluationStructureCollection.Clear()
                    EvaluationStructureCollection.Add(EVS)
                    EVS = Nothing
                    ActiveMainform1.ÖğeLicenceInfoRemainDays.Text = "218"
                    Return True
                End If
            End If

            Return False
        End If
    End Function
    ''' <summary>
    ''' Builds a registered entry from the product, licence ID and PC fields and the parsed period.
    ''' It zeroes the counters and uses 1900-01-01 for the demo dates. Exceptions are swallowed, so
    ''' on failure the collection may keep its old entry.
    ''' </summary>
    Private Sub CreateEvaluationStructure()
        Try

            Dim EVS As New EvaluationStructure

            EVS.DemoStartDate = New Date(1900, 1, 1)
            EVS.DemoLastCheckDate = New Date(1900, 1, 1)
            EVS.DemoCheckCount = 0
            EVS.KeyStr = String.Empty

            EVS.UrunAdi = cmbProduct.Text
            EVS.user_GUID = txtGUID.Text
            EVS.user_PC = txtPC.Text
            EVS.reg_date = Now
            EVS.LicensePeriod = licence_period
            EVS.LastCheck = Now
            EVS.CheckCount = 0


            ' After Clear and Add the collection holds only this entry, which the activation
            ' handler then adjusts and saves.
            EvaluationStructureCollection.Clear()
            EvaluationStructureCollection.Add(EVS)
            EVS = Nothing

            Me.Close()

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Like the setters below, this reads the stored entry, changes one field, then clears the
    ''' collection and adds the entry back. Nothing is written to licence.dat here, and any
    ''' exception, such as an empty collection, is ignored.
    ''' </summary>
    Public Sub SetCheckDate()
        Try
            Dim EVS As EvaluationStructure = EvaluationStructureCollection(1)
            EVS.LastCheck = Now
            EvaluationStructureCollection.Clear()
            EvaluationStructureCollection.Add(EVS)
        Catch ex As Exception

        End Try
    End Sub
    Public Sub SetRegDate(ByVal date1 As Date)
        Try
            Dim EVS As EvaluationStructure = EvaluationStructureCollection(1)
            EVS.reg_date = date1
            EvaluationStructureCollection.Clear()
            EvaluationStructureCollection.Add(EVS)
        Catch ex As Exception

        End Try
    End Sub
    Public Sub SetDemoCheckDate()
        Try
            Dim EVS As EvaluationStructure = EvaluationStructureCollection(1)
            EVS.DemoLastCheckDate = Now
            EvaluationStructureCollection.Clear()
            EvaluationStructureCollection.Add(EVS)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Each call adds one to CheckCount and records the time. Three calls from 0 leave it at 3
    ''' until ResetCheckCount sets it back.
    ''' </summary>
    Public Sub SetCheckCount()
        Try
            Dim EVS As EvaluationStructure = EvaluationStructureCollection(1)
            EVS.LastCheck = Now
            EVS.CheckCount = EVS.CheckCount + 1
            EvaluationStructureCollection.Clear()
            EvaluationStructureCollection.Add(EVS)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' The demo counterpart of SetCheckCount: it increments DemoCheckCount and records the demo
    ''' check time.
    ''' </summary>
    Public Sub SetDemoCheckCount()
        Try
            Dim EVS As EvaluationStructure = EvaluationStructureCollection(1)
            EVS.DemoLastCheckDate = Now
            EVS.DemoCheckCount = EVS.DemoCheckCount + 1
            EvaluationStructureCollection.Clear()
            EvaluationStructureCollection.Add(EVS)
        Catch ex As Exception

        End Try
    End Sub
    Public Sub ResetCheckCount()
        Try
            Dim EVS As EvaluationStructure = EvaluationStructureCollection(1)
            EVS.CheckCount = 0
            EvaluationStructureCollection.Clear()
            EvaluationStructureCollection.Add(EVS)
        Catch ex As Exception

        End Try
    End Sub
    Public Sub ResetDemoCheckCount()
        Try
            Dim EVS As EvaluationStructure = EvaluationStructureCollection(1)
            EVS.DemoCheckCount = 0
            EvaluationStructureCollection.Clear()
            EvaluationStructureCollection.Add(EVS)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Overwrites only DemoStartDate, leaving the demo counter and check date as they were.
    ''' </summary>
    Public Sub ResetDemoRegisterDate(ByVal date1 As Date)
        Try
            Dim EVS As EvaluationStructure = EvaluationStructureCollection(1)
            EVS.DemoStartDate = date1
            EvaluationStructureCollection.Clear()
            EvaluationStructureCollection.Add(EVS)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Fills the form from the stored entry and chooses which path the activate button takes. txtPC
    ''' ends up with the GetModherBoard value because the later assignment overwrites KeyStr.
    ''' </summary>
    Private Sub RegisterForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim EvC As EvaluationStructure = EvaluationStructureCollection(1)

        txtPC.Text = EvC.KeyStr
        txtGUID.Text = EvC.user_GUID

        cmbProduct.Text = ActiveMainform1.Text

        Me.txtGUID.Text = EvC.user_GUID

        Me.txtPC.Text = GetModherBoard()


        'label 1 yapılmış mı
        StartLabelLicenceProduct.Text = Class1.GetStr("186")
        ' label2
        StartLabelLicenceLicenceID.Text = Class1.GetStr("95")
        'label3
        LabelLicenceInfoRegDate.Text = Class1.GetStr("104")

        'label4
        LabelLicenceInfoExpDate.Text = Class1.GetStr("187")

        ' label5
        LabelLicenceInfoRemainDays.Text = Class1.GetStr("219")


        ' An empty licence ID means unregistered. The button gets the new-registration caption and
        ' the collection is reset to a blank entry.
        If Me.txtGUID Is Nothing Or Me.txtGUID.Text = String.Empty Then
            Me.btnActivate.Text = Class1.GetStr("160")
            Dim EVS As New EvaluationStructure
            EVS.UrunAdi = String.Empty
            EVS.user_PC = String.Empty
            EVS.DemoStartDate = New Date(1900, 1, 1)
            EVS.DemoLastCheckDate = Now
            EVS.DemoCheckCount = 0
            EVS.KeyStr = String.Empty
            EVS.UrunAdi = String.Empty
            EVS.user_GUID = String.Empty
            EVS.user_PC = String.Empty
            EVS.reg_date = New Date(1900, 1, 1)

            EvaluationStructureCollection.Clear()
            EvaluationStructureCollection.Add(EVS)
            EVS = Nothing
        Else

            ' With a stored ID, the button gets the caption that routes clicks to the check path,
            ' and the ID field is locked.
            Me.btnActivate.Text = Class1.GetStr("146")
            Me.txtGUID.Enabled = False
            LabelProduct.Text = EvC.UrunAdi
            LabelLicenceInfo.Text = EvC.user_GUID
            LabelRegisterDate.Text = EvC.reg_date
            Dim date2 As Date = Now
            Dim date1 As Date = EvC.reg_date
            Dim period1 As Integer = EvC.LicensePeriod
            ' LicensePeriod is added as months. A registration date plus a period of 12 gives an
            ' end date one year later. The days are then counted from now, so an end 40 days ahead
            ' shows 40, and a past end shows a negative count.
            Dim enddate As Date = DateAdd(DateInterval.Month, period1, date1)
            Dim num As Long = DateDiff(DateInterval.Day, date2, enddate)
            ' Above 1095 remaining days, both labels show the fixed text "91" instead of the date
            ' and day count.
            If num > 1095 Then
                Me.LabelExpirationDate.Text = "91"
                Me.LabelKalanGun.Text = "91"
            Else
                Me.LabelExpirationDate.Text = enddate
                Me.LabelKalanGun.Text = num
            End If


        End If

    End Sub

    ''' <summary>
    ''' Returns the full response body for a GET to uri, using the current user's default
    ''' credentials. On any exception it shows the message and returns an empty string, which
    ''' callers treat as a non-matching reply.
    ''' </summary>
    Public Function GetWebResponse(ByVal uri As String) As String
        Try
            Dim request As WebRequest = WebRequest.Create(uri)

            request.Credentials = CredentialCache.DefaultCredentials
            Dim response As WebResponse = request.GetResponse()
            Dim dataStream As System.IO.Stream = response.GetResponseStream()

            Dim reader As New StreamReader(dataStream)
            Dim responseFromServer As String = reader.ReadToEnd()
            ' The reader and the response are closed after reading so the connection is released.
            ' An exception before this point skips these Close calls.
            reader.Close()
            response.Close()
            Return responseFromServer
        Catch err As Exception

            MsgBox(err.Message, , "Registro")
            Return String.Empty
        End Try

    End Function


    ''' <summary>
    ''' Puts the same blank entry in the collection that the reset path uses. It writes neither the
    ''' registry flag nor licence.dat.
    ''' </summary>
    Public Sub RESETkeyDates()
        Dim EVS As New EvaluationStructure

        EVS.UrunAdi = String.Empty
        EVS.user_PC = String.Empty
        EVS.DemoStartDate = New Date(1900, 1, 1)
        EVS.DemoLastCheckDate = Now
        EVS.DemoCheckCount = 0
        EVS.KeyStr = String.Empty
        EVS.UrunAdi = String.Empty
        EVS.user_GUID = String.Empty
        EVS.user_PC = String.Empty
        EVS.reg_date = New Date(1900, 1, 1)

        EvaluationStructureCollection.Clear()
        EvaluationStructureCollection.Add(EVS)

        EVS = Nothing

    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Shows the remaining days computed from the server's licence reply. The reply loses "EVET"
    ''' and its line feeds, and "YOK" becomes the separator "R". This should leave three parts:
    ''' registration date, expiration date and a month count. A reply without them throws at the
    ''' index access.
    ''' </summary>
    Private Sub RegisterForm_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles MyBase.MouseDoubleClick
        Dim registerinfo As ArrayList = GetRegisterInfo()
        Dim DT As String() = GetLicenceDateFromServer(registerinfo).Replace("EVET", String.Empty).Replace("YOK", "R").Replace(vbLf, String.Empty).Trim.Split("R"c)
        Dim register_date As New Date(DT(0).Trim.Split("-"c)(0), DT(0).Trim.Split("-"c)(1), DT(0).Trim.Split("-"c)(2))
        Dim expire_date As New Date(DT(1).Trim.Split("-"c)(0), DT(1).Trim.Split("-"c)(1), DT(1).Trim.Split("-"c)(2))
        ' Int truncates the month token, so "6" adds 6 months to the expiration date. The days are
        ' counted from the registration date to that result, not from today.
        Dim expire_date_add As Date = DateAdd(DateInterval.Month, Int(DT(2).Trim), expire_date)
        Dim licence_remain_time As Long = DateDiff(DateInterval.Day, register_date, expire_date_add)
        MsgBox("Kalan gün: " & licence_remain_time)
    End Sub

End Class
