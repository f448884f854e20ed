' Runs a Windows Forms connection test against licensing servers, the HMRC transaction engine
' (live and test) and the MTD API. Each button calls PostToSite with a URL, a body (dummy XML from
' embedded resources, or empty for MTD), a button number and a server type. PostToSite applies the
' chosen proxy, posts synchronously and passes any HTTP response to onResponseFinished.
' onResponseFinished extracts a display value, validates the body for the server type, logs the
' outcome and calls myControlColour, which adds 0 or 1 to the stored button number to paint the
' right button green or red. setFormProxyOptions keeps the three proxy check boxes mutually
' exclusive.
Imports System.IO
Imports System.Net
Imports System.Reflection
Imports System.Xml

Public Class HMRCPostTest

#Region "Local Class Variables"
    Private myTime As String
    ''' <summary>
    ''' Button number (1, 3, 5 or 7) of the test in progress. PostToSite sets it and myControlColour
    ''' reads it. onResponseFinished declares a local of the same name, so it does not change this
    ''' field.
    ''' </summary>
    Private myPointer As Integer
    Private myProxyString As String
    ''' <summary>
    ''' Chooses the response check in onResponseFinished. These values are not the button numbers
    ''' used for colouring.
    ''' </summary>
    Private Enum ServerTypeEnum
        Lic = 0
        HMRC = 1
        MTD = 2
    End Enum
#End Region

#Region "Public Class Variables"
    ''' <summary>
    ''' Licensing server URLs, set from outside this class. A blank value skips that server.
    ''' </summary>
    Public LicServer As String
    Public AltLicServer As String
    ''' <summary>
    ''' Set True only by onResponseFinished, when a licence response passes IsValidLicXML.
    ''' </summary>
    Public LicSuc As Boolean
#End Region

#Region "XML Pulls from Embeded Resources"      'submissionDummy extracts (Dummy) XML file from embedded resource (intended for testing support)
    ''' <summary>
    ''' Reads the embedded resource named after the assembly plus ".Dummy.xml" on every access and
    ''' returns it re-serialised as one XML string. licenseDummy does the same with licDummy.xml.
    ''' </summary>
    Private ReadOnly Property submissionDummy() As String
        Get
            Dim xDoc As New XmlDocument
            Dim thisAssemblyName = Assembly.GetExecutingAssembly.GetName.Name
            Dim xmlStream As System.IO.Stream = _
               Assembly.GetExecutingAssembly. _
               GetManifestResourceStream(thisAssemblyName & "." & "Dummy.xml")
            xDoc.Load(xmlStream)
            Return xDoc.OuterXml
        End Get
    End Property
    Private ReadOnly Property licenseDummy() As String
        Get
            Dim xDoc As New XmlDocument
            Dim thisAssemblyName = Assembly.GetExecutingAssembly.GetName.Name
            Dim xmlStream As System.IO.Stream = _
               Assembly.GetExecutingAssembly. _
               GetManifestResourceStream(thisAssemblyName & "." & "licDummy.xml")
            xDoc.Load(xmlStream)
            Return xDoc.OuterXml
        End Get
    End Property
#End Region

    Private Sub HMRCPostTest_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Blocks closing while the application proxy is selected with a missing name or a bad
        ' port, so the user must correct it or deselect it.
        If ValidateProxy() = False Then e.Cancel = True
    End Sub

    ''' <summary>
    ''' Only the application proxy is checked. The port must parse as an unsigned 16-bit value other
    ''' than zero, so 1 to 65535 passes and "0", "70000" or "abc" fail. A False result has already
    ''' shown its message.
    ''' </summary>
    Private Function ValidateProxy() As Boolean
        If AppProxyChk.Checked = True Then
            If AppProxyTxt.Text = "" Then MsgBox("No application proxy server name has been entered.", MsgBoxStyle.Exclamation, "Missing Value") : Return False
            Dim appProxyPort As UShort
            If UShort.TryParse(AppProxyPortTxt.Text, appProxyPort) = False OrElse appProxyPort = 0 Then MsgBox("The application proxy port is either missing or invalid.", MsgBoxStyle.Exclamation, "Invalid Value") : Return False
        End If
        Return True
    End Function

    Private Sub HMRCPostTest_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Checking No Proxy triggers case 2 of setFormProxyOptions when the box changes, which
        ' disables both proxy text pairs.
        NoProxyChk.Checked = True
        PCProxyTxt.Text = DefaultProxys.GetProxyServerName()
        PCProxyPortTxt.Text = DefaultProxys.GetProxyServerPort()
        ' When the system proxy lookup returns both placeholder values, the PC proxy option cannot
        ' be chosen.
        If PCProxyTxt.Text = "No Proxy Specified" And PCProxyPortTxt.Text = "None" Then
            PCProxyChk.Enabled = False
        End If
    End Sub

    Private Sub VELROLIXPrimaryBtn_Click(sender As Object, e As EventArgs) Handles VELROLIXPrimaryBtn.Click
        ' LicSuc is set by onResponseFinished. The alternate server is tried only if the
        ' primary is blank or did not pass.
        LicSuc = False
        ' Both servers use button number 1, so the primary button shows the last result.
        ' PostToSite runs synchronously, so LicSuc is settled before the next line reads it.
        If LicServer <> "" Then PostToSite(LicServer, licenseDummy, 1, ServerTypeEnum.Lic)
        If LicSuc = False And AltLicServer <> "" Then PostToSite(AltLicServer, licenseDummy, 1, ServerTypeEnum.Lic)
    End Sub

    Private Sub MTDBtn_Click(sender As Object, e As EventArgs) Handles MTDBtn.Click
        ' If the config key is absent, AppSettings returns Nothing and the built-in URL is used.
        ' The body is empty, and IsValidMTD alone decides the result.
        PostToSite(If(ConfigurationManager.AppSettings("MTDServer"), "https://api.service.hmrc.gov.uk"), "", 3, ServerTypeEnum.MTD)
    End Sub

    Private Sub HMRCLiveBtn_Click(sender As Object, e As EventArgs) Handles HMRCLiveBtn.Click
        PostToSite(If(ConfigurationManager.AppSettings("HMRCLiveServer"), "https://transaction-engine.tax.service.gov.uk/submission"), submissionDummy, 5, ServerTypeEnum.HMRC)
    End Sub

    Private Sub HMRCTestBtn_Click(sender As Object, e As EventArgs) Handles HMRCTestBtn.Click
        PostToSite(If(ConfigurationManager.AppSettings("HMRCTestServer"), "https://test-transaction-engine.tax.service.gov.uk/submission"), submissionDummy, 7, ServerTypeEnum.HMRC)
    End Sub

    Private Sub ExitBtn_Click(sender As Object, e As EventArgs) Handles ExitBtn.Click
        Me.Close()
    End Sub

    Private Sub NoProxyChk_CheckedChanged(sender As Object, e As EventArgs) Handles NoProxyChk.CheckedChanged
        ' The base numbers 1, 3 and 5 let setFormProxyOptions add 1 when a box is checked.
        setFormProxyOptions(1, NoProxyChk.Checked)
    End Sub

    Private Sub AppProxyChk_CheckedChanged(sender As Object, e As EventArgs) Handles AppProxyChk.CheckedChanged
        setFormProxyOptions(3, AppProxyChk.Checked)
    End Sub

    Private Sub PCProxyChk_CheckedChanged(sender As Object, e As EventArgs) Handles PCProxyChk.CheckedChanged
        setFormProxyOptions(5, PCProxyChk.Checked)
    End Sub

    Private Sub PostToSite(ByVal myURL As String, ByVal postData As String, ByVal counter As Integer, ByVal ST As ServerTypeEnum)

        Dim httpReq As HttpWebRequest = Nothing

        Try

            ' Runs before anything else, so an invalid application proxy leaves the log, cursor
            ' and button colour untouched.
            If ValidateProxy() = False Then Exit Sub

            ' Stored because myControlColour needs the button number after the response has been
            ' handled.
            myPointer = counter
            myTime = TimeOfDay.ToString("HH:mm")
            ResultsLst.Items.Add(myTime & " : " & myURL)

            Me.Cursor = Cursors.WaitCursor
            responseLbl.Visible = True

            ' This is a process-wide setting: the body is sent at once instead of waiting for a
            ' 100-Continue reply.
            ServicePointManager.Expect100Continue = False

            httpReq = DirectCast(WebRequest.Create(myURL), HttpWebRequest)
            httpReq.Method = "POST"

            'No proxy - remove all
            If NoProxyChk.Checked = True Then
                myProxyString = ""
                httpReq.Proxy = Nothing
            Else    'Otherwise set proxy according to appropriate test
                ' The application fields have passed ValidateProxy. The PC proxy port text comes
                ' from DefaultProxys, and non-numeric text makes CInt throw, which ends in the
                ' outer Catch.
                Dim servername As String
                Dim port As Integer
                If AppProxyChk.Checked = True Then
                    servername = Trim(AppProxyTxt.Text)
                    port = CInt(AppProxyPortTxt.Text)
                Else
                    servername = Trim(PCProxyTxt.Text)
                    port = CInt(PCProxyPortTxt.Text)
                End If

                httpReq.Proxy = New WebProxy(servername, port)
            End If

            Try

                ' GetRequestStream and GetResponse block the UI thread until the server answers or
                ' the request times out.
                Dim sw As New StreamWriter(httpReq.GetRequestStream())

                sw.Write(postData)
                sw.Close()

                ' A success status arrives here. Error statuses raise a WebException instead.
                Dim httpRes As HttpWebResponse = DirectCast(httpReq.GetResponse(), HttpWebResponse)
                onResponseFinished(httpRes, True, ST)

            Catch ex As WebException

                ' Error statuses such as 404 still carry a response, which goes through the same
                ' validation. This is how the MTD check can pass.
                Dim httpResp As HttpWebResponse = DirectCast(ex.Response, HttpWebResponse)
                If httpResp IsNot Nothing Then
                    onResponseFinished(httpResp, True, ST)
                Else

                    ' When there is no response at all, for example a connection or name failure,
                    ' the attempt is logged as failed and the button turns red. myControlColour
                    ' also resets the cursor.
                    ResultsLst.Items.Add("Failed: " & ex.Message)
                    ResultTxt.Text = ""
                    myControlColour(1)
                End If
            End Try

        Catch ex As Exception

            ' Other errors only show a message and leave the button colour unchanged, so the wait
            ' state is cleared here.
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error Occurred")
            Me.Cursor = Cursors.Default
            responseLbl.Visible = False

        End Try

    End Sub

    ''' <summary>
    ''' Reads the whole body, derives the text to log, runs the check for the server type and
    ''' records success or failure. Every shown call passes True for PerformExtraCheck; with False,
    ''' any response counts as success.
    ''' </summary>
    Private Sub onResponseFinished(ByVal Resp As HttpWebResponse, ByVal PerformExtraCheck As Boolean, ByVal ServTyp As ServerTypeEnum)

        Dim strReader As New StreamReader(Resp.GetResponseStream())
        Dim myString As String = strReader.ReadToEnd()
        strReader.Close()

        ' Trace for "<ResponseEndPoint>abc</ResponseEndPoint>": Mid$ starts just past "<", giving
        ' "ResponseEndPoint>abc</...". In that text ">" is at 17 and the next "<" is at 21, so the
        ' length is 21-17-1 = 3, and Mid$ from 18 yields "abc".
        Dim myPointer As Integer = InStr(myString, "<ResponseEndPoint")

        ' ResultTxt is hidden and only holds the text written to the results log.
        ResultTxt.Text = myString
        If myPointer > 0 Then
            ResultTxt.Text = Mid$(myString, myPointer + 1)
            myPointer = InStr(ResultTxt.Text, ">")
            If myPointer > 0 Then
                Dim myEnd As Integer = InStr(ResultTxt.Text, "<")
                ' If no "<" exists, myEnd stays 0 and Mid$ returns an empty string. ResultTxt then
                ' keeps the text that starts after the tag opening.
                If myEnd > myPointer Then myEnd = myEnd - myPointer - 1
                Dim myresult As String = Mid$(ResultTxt.Text, myPointer + 1, myEnd)
                If myresult > "" Then ResultTxt.Text = myresult
            End If
        End If

        Dim myRec As Boolean = True
        If PerformExtraCheck = True Then
            Select Case ServTyp
                Case ServerTypeEnum.Lic
                    myRec = IsValidLicXML(myString)
                    ' Only a passing licence response sets LicSuc. A failure leaves it False, so
                    ' the alternate server is tried next.
                    If myRec = True Then LicSuc = True
                Case ServerTypeEnum.MTD
                    myRec = IsValidMTD(Resp, myString)
                Case Else
                    myRec = IsValidCredXML(myString)
            End Select
        End If

        If myRec = True Then
            If ServTyp = ServerTypeEnum.MTD Then
                ' An MTD success logs a bare line; other server types append the extracted value.
                ResultsLst.Items.Add("Success")
            Else
                ResultsLst.Items.Add("Success: " & ResultTxt.Text)
            End If
            myControlColour(0)
        Else

            ResultsLst.Items.Add("Failure: " & ResultTxt.Text)
            myControlColour(1)

        End If

    End Sub

    Private Sub myControlColour(ByVal counter As Object)

        Dim colGreen As Color = System.Drawing.Color.FromArgb(34, 177, 76)
        Dim colRed As Color = System.Drawing.Color.FromArgb(237, 28, 36)

        ' The sum is the button number plus 0 for success or 1 for failure: 7 + 1 = 8 paints the
        ' HMRC Test button red. Any other sum changes no colour but still clears the wait state
        ' below.
        Select Case myPointer + counter

            Case 1                  'Primary licensing server successful
                VELROLIXPrimaryBtn.BackColor = colGreen


            Case 2
                VELROLIXPrimaryBtn.BackColor = colRed


            Case 3
                MTDBtn.BackColor = colGreen


            Case 4
                MTDBtn.BackColor = colRed


            Case 5
                HMRCLiveBtn.BackColor = colGreen

            Case 6
                HMRCLiveBtn.BackColor = colRed

            Case 7
                HMRCTestBtn.BackColor = colGreen

            Case 8
                HMRCTestBtn.BackColor = colRed

        End Select

        Me.Cursor = Cursors.Default
        responseLbl.Visible = False

    End Sub

    ''' <summary>
    ''' Each check box passes its odd base number, plus 1 when checked, so even cases handle a box
    ''' being checked and odd cases a box being cleared. Changing Checked here raises the other
    ''' boxes' handlers again. Those nested calls land in the unchecked cases and do nothing while
    ''' one box is still checked.
    ''' </summary>
    Public Sub setFormProxyOptions(ByVal myPointer As Integer, ByVal fldBool As Boolean)

        Dim add As Integer = 0
        If fldBool = True Then add = 1

        Select Case myPointer + add

            Case 1  'No Proxy unchecked

                ' Clearing the last selected option puts No Proxy back, so one choice stays
                ' selected.
                If AppProxyChk.Checked = False And PCProxyChk.Checked = False Then NoProxyChk.Checked = True

            Case 2  'No Proxy checked

                AppProxyChk.Checked = False
                PCProxyChk.Checked = False
                AppProxyTxt.Enabled = False
                AppProxyPortTxt.Enabled = False
                PCProxyTxt.Enabled = False
                PCProxyPortTxt.Enabled = False

            Case 3  'Application Proxy unchecked

                If AppProxyChk.Checked = False And PCProxyChk.Checked = False Then NoProxyChk.Checked = True

            Case 4  'Application Proxy checked

                NoProxyChk.Checked = False
                PCProxyChk.Checked = False
                AppProxyTxt.Enabled = True
                AppProxyPortTxt.Enabled = True
                PCProxyTxt.Enabled = False
                PCProxyPortTxt.Enabled = False

            Case 5  'PC Proxy unchecked

                If AppProxyChk.Checked = False And PCProxyChk.Checked = False Then NoProxyChk.Checked = True

            Case 6  'PC Proxy checked

                NoProxyChk.Checked = False
                AppProxyChk.Checked = False
                AppProxyTxt.Enabled = False
                AppProxyPortTxt.Enabled = False
                PCProxyTxt.Enabled = True
                PCProxyPortTxt.Enabled = True

        End Select

    End Sub

    ''' <summary>
    ''' Passes only when the text parses and has Root/App/Serial, Root/App/FullSerial and
    ''' Root/App/Error nodes. The Error node only needs to exist; its content is not read.
    ''' </summary>
    Private Function IsValidLicXML(ByVal s As String) As Boolean

        '       Input Param holds the XML response text
        Dim result As Boolean = False

        Try

            Dim xdoc As New XmlDocument()
            ' With no resolver, loading does not fetch external DTDs or entities.
            xdoc.XmlResolver = Nothing
            xdoc.LoadXml(s)

            If xdoc.SelectSingleNode("Root/App/Serial") Is Nothing OrElse xdoc.SelectSingleNode("Root/App/FullSerial") Is Nothing OrElse xdoc.SelectSingleNode("Root/App/Error") Is Nothing Then
                result = False
            Else
                result = True
            End If

        Catch exp As Exception
            'Dont want to generate errors for the user here - this is a low usage test utility
            result = False
        End Try

        Return result

    End Function

    ''' <summary>
    ''' Passes when any GovTalk envelope error Number equals 1046 after trimming. Other numbers, no
    ''' errors or unparseable text give False.
    ''' </summary>
    Private Function IsValidCredXML(ByVal s As String) As Boolean

        Dim result As Boolean = False

        Try

            Dim xdoc As New XmlDocument()
            xdoc.XmlResolver = Nothing
            xdoc.LoadXml(s)

            Dim ns As XmlNamespaceManager = New XmlNamespaceManager(xdoc.NameTable)
            ns.AddNamespace("ns", "http://www.govtalk.gov.uk/CM/envelope")
            Dim NodeList As XmlNodeList = xdoc.SelectNodes("ns:GovTalkMessage/ns:GovTalkDetails/ns:GovTalkErrors/ns:Error/ns:Number", ns)

            If NodeList.Count > 0 Then
                For i As Integer = 0 To NodeList.Count - 1
                    Dim myIntString As String = Trim(NodeList(i).InnerText)
                    If myIntString = "1046" Then result = True
                Next
            End If

        Catch exp As Exception
            'Dont want to generate errors for the user here - this is a low usage test utility
            result = False
        End Try

        Return result

    End Function

    Private Function IsValidMTD(ByVal Resp As HttpWebResponse, ByVal s As String) As Boolean         'As an unauthorised call we are expecting a body not found result (no results just empty place holder)

        Dim result As Boolean = False

        Try

            ' The 404 arrives through the WebException branch of PostToSite. CompareMethod.Text
            ' makes the code match regardless of letter case.
            If Resp.StatusCode = System.Net.HttpStatusCode.NotFound AndAlso InStr(s, "MATCHING_RESOURCE_NOT_FOUND", CompareMethod.Text) > 0 Then
                result = True
            End If

        Catch exp As Exception

            result = False

        End Try

        Return result

    End Function

End Class
