' Loads the mail server's settings from an INI-style file into the form's fields and controls.
' When the stored POP3 port is replaced by the default, it also re-creates the Windows firewall
' rules through netsh. sGetINI does every key lookup, and GetCertName turns a stored certificate
' thumbprint into a display name. The other routines are helpers: host resolution, a machine
' identifier hashed through getMd5Hash, IPv4 address selection, status-label updates on the UI
' thread, time formatting, and reading the service's start mode and performance counters into the
' form.
Imports System.Runtime.InteropServices, System.Threading, System.Management, System.Security, System.Globalization
Imports System.IO, System.Text.RegularExpressions, System.Data, System.Net, System.Net.Sockets, System.Net.Mail, System.Net.NetworkInformation, System.Security.Cryptography.X509Certificates, System.Text
Imports Microsoft.Win32, System.ServiceProcess
Partial Public Class MailManager
    Inherits Form

    ''' <summary>
    ''' Returns 1 if the file is missing, if any read throws, or if SMTPDomain is still the "?"
    ''' default; the firewall work is skipped in all of those cases. Otherwise it returns 0.
    ''' </summary>
    Public Function Read_Settings() As Integer ' Reads settings from file
        Dim LastPort, ParsedPort As Int32
        Try
            ' Dir returns an empty string when no normal file matches the path, so a missing file
            ' is treated as unconfigured.
            If Dir(sINIFile, FileAttribute.Normal) = vbNullString Then
                Return 1
            End If
            Dim SIMPLE As New Simple3Des("<encryption-key>")
            SMTPDomain = sGetINI(sINIFile, "SMTP", "SMTPDomain", "?", False)
            ' Numeric lookups fall back to the given default when the stored text is not numeric,
            ' so "abc" for RetentionDuration gives 60.
            RequestSMTPAuthentication = sGetINI(sINIFile, "SMTP", "RequestSMTPAuthentication", 1, True)
            TLSEnabled = sGetINI(sINIFile, "SMTP", "TLSEnabled", 0, True)
            SPFCheck = sGetINI(sINIFile, "SMTP", "SPFCheck", 0, True)
            ProperHELOCheck = sGetINI(sINIFile, "SMTP", "ProperHELOCheck", 0, True)
            RetentionDuration = sGetINI(sINIFile, "SMTP", "RetentionDuration", 60, True)
            DiscoveryMode = sGetINI(sINIFile, "SMTP", "DiscoveryMode", 0, True)
            SMTPDelivery = sGetINI(sINIFile, "SMTP", "SMTPDelivery", 0, True)
            SMTPProxy = sGetINI(sINIFile, "SMTP", "SMTPProxy", "", False)
            SaveAttachments = sGetINI(sINIFile, "SMTP", "SaveAttachments", 0, True)
            ' The default is the current time as text. If the stored text does not parse, TryParse
            ' sets DiscoveryEnds to DateTime.MinValue.
            DateTime.TryParse(sGetINI(sINIFile, "SMTP", "DiscoveryEnds", Now, False), DiscoveryEnds)
            ' Read as non-numeric text, so any stored text is returned as it stands.
            SMTPPorts = sGetINI(sINIFile, "SMTP", "SMTPPorts", 25, False)
            POP3Port = sGetINI(sINIFile, "POP3", "POP3Port", 110, True)
            BlacklistEP = sGetINI(sINIFile, "Server", "BlacklistEP", 0, True)
            QuarantinePeriod = sGetINI(sINIFile, "Server", "QuarantinePeriod", 300, True)
            FailureCount = sGetINI(sINIFile, "Server", "FailureCount", 15, True)
            FailurePeriod = sGetINI(sINIFile, "Server", "FailurePeriod", 60, True)
            ' The file stores a thumbprint. The control shows the certificate's name, or nothing
            ' when no match is found.
            ServerCert.Text = GetCertName(sGetINI(sINIFile, "Server", "ServerCert", "", False))
            Logging = sGetINI(sINIFile, "Server", "Logging", "0", True)
            ' Developer is read only when Logging is positive; otherwise it keeps whatever value
            ' it already had.
            If Logging > 0 Then
                Developer = Int(sGetINI(sINIFile, "Server", "Developer", "0", True))
            End If
            SIMPLE = Nothing
            ' "?" is what sGetINI returns when the key is absent or empty, so the file counts as
            ' unconfigured.
            If SMTPDomain = "?" Then
                Return 1
            End If
        Catch
            Return 1
        End Try
        ' LastPort keeps the port as read from the file. The firewall branch below runs only if
        ' the range check replaces it.
        LastPort = POP3Port
        ParsedPort = 0
        Try
            Int16.TryParse(POP3Port, NumberStyles.Integer, Nothing, ParsedPort)
        Catch
            POP3PortEntry.Text = ParsedPort
            POP3Port = POP3PortEntry.Text
        End Try
        ' Values of 0 or below, or 65535 and above, become 110. For example, a stored 70000
        ' becomes 110 and differs from LastPort, so the rules are rewritten for 110.
        If POP3Port <= 0 Or POP3Port >= 65535 Then
            POP3Port = 110
            POP3PortEntry.Text = POP3Port
        End If
        ' On the XPMode path, the old rule is removed by LastPort's number before the new port is
        ' opened.
        If POP3Port <> LastPort Then
            Try
                ' XPMode selects the older "netsh firewall" syntax, which deletes by port number;
                ' advfirewall deletes by rule name instead.
                If XPMode Then
                    Shell("netsh firewall delete portopening protocol=TCP port=" & LastPort, AppWinStyle.Hide, True)
                Else
                    Shell("netsh advfirewall firewall delete rule name=""BeltaraSMTP (POP3)""", AppWinStyle.Hide, True)
                End If
            Catch
            End Try
            ' The delete and the add each sit in their own Try, so a failed delete still lets the
            ' add run. Shell's True argument waits for netsh to exit before going on.
            Try
                If XPMode Then
                    Shell("netsh firewall add portopening name=""BeltaraSMTP (POP3)"" protocol=TCP port=" & POP3Port & " mode=enable", AppWinStyle.Hide, True)
                Else
                    Shell("netsh advfirewall firewall add rule name=""BeltaraSMTP (POP3)"" dir=in action=allow protocol=TCP localport=" & POP3Port, AppWinStyle.Hide, True)
                End If
            Catch
            End Try
            ' The list is empty at Load, before ShowSettings fills it; the SMTP rule is then left
            ' as it is. Items are joined in reverse, so "25", "587", "465" become "465,587,25".
            If SMTPListenPortsList.Items.Count > 0 Then
                Dim s As String = SMTPListenPortsList.Items(0)
                For i = 1 To SMTPListenPortsList.Items.Count - 1
                    s = SMTPListenPortsList.Items(i) & "," & s
                Next
                ' Only digits and commas may reach the netsh command line, so "25 (SMTP)" becomes
                ' "25". The older "netsh firewall" syntax takes one port a call.
                s = Regex.Replace(s, "[^0-9,]", "")
                Try
                    If XPMode Then
                        For Each ListenPort As String In s.Split(","c)
                            Shell("netsh firewall delete portopening protocol=TCP port=" & ListenPort, AppWinStyle.Hide, True)
                        Next
                    Else
                        Shell("netsh advfirewall firewall delete rule name=""BeltaraSMTP (SMTP)""", AppWinStyle.Hide, True)
                    End If
                Catch
                End Try
                Try
                    If XPMode Then
                        For Each ListenPort As String In s.Split(","c)
                            Shell("netsh firewall add portopening name=""BeltaraSMTP (SMTP)"" protocol=TCP port=" & ListenPort & " mode=enable", AppWinStyle.Hide, True)
                        Next
                    Else
                        ' Advfirewall accepts a comma list in localport, so one rule covers every
                        ' listed port.
                        Shell("netsh advfirewall firewall add rule name=""BeltaraSMTP (SMTP)"" dir=in action=allow protocol=TCP localport=" & s, AppWinStyle.Hide, True)
                    End If
                Catch
                End Try
            End If
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Searches the LocalMachine personal store by thumbprint and takes the CN value, or the O
    ''' value if there is no CN. The value ends at ", " or at the end of the string, so
    ''' "CN=mail.example.org, O=Org" gives "mail.example.org". Quotes are stripped, and any failure
    ''' yields an empty string.
    ''' </summary>
    Private Function GetCertName(ByVal Thumbprint As String) As String
        Dim X509Store As New X509Store(StoreLocation.LocalMachine)
        Dim RegExCN As New Regex("(CN=)([\w|\s|\.|\d|\\|\-|,|\*|_|""]+)(,\s|$)")
        Dim RegExO As New Regex("(O=)([\w|\s|\.|\d|\\|\-|,|\*|_|""]+)(,\s|$)")
        Dim sCertName = ""
        Try
            X509Store.Open(OpenFlags.ReadOnly)
            If X509Store.Certificates.Find(X509FindType.FindByThumbprint, Thumbprint, False).Count > 0 Then
                Dim oX509cer2 As X509Certificate2 = X509Store.Certificates.Find(X509FindType.FindByThumbprint, Thumbprint, False)(0)
                If RegExCN.Match(oX509cer2.Subject).Success Then
                    sCertName = RegExCN.Match(oX509cer2.SubjectName.Name).Groups(2).Value
                ElseIf RegExO.Match(oX509cer2.Subject).Success Then
                    sCertName = RegExO.Match(oX509cer2.SubjectName.Name).Groups(2).Value
                End If
            End If
            X509Store.Close()
        Catch
        End Try
        Return sCertName.Replace("""", "")
    End Function

    ''' <summary>
    ''' Looks in the first section whose header matches, ignoring case and spaces, so "[ SMTP ]"
    ''' matches "SMTP". Returns the first key match, with the key trimmed and compared in lower
    ''' case. Later sections with the same name are never reached.
    ''' </summary>
    Private Function sGetINI(ByVal INIFile As String, ByVal Section As String, ByVal Key As String, ByVal sDefault As String, ByVal Numeric As Boolean) As String
        ' The whole file is read again on every call and split into lines, CRLF or LF.
        Dim sr As New StreamReader(INIFile), MyList() As String = Regex.Split(sr.ReadToEnd, "\r?\n"), rx As New Regex("="), Output As String = sDefault, SectionFound As Boolean = False
        Section = Section.ToLowerInvariant
        Key = Key.ToLowerInvariant
        sr.Close()
        For Each s As String In MyList
            ' Header lines are only tested this way until the section is found.
            If SectionFound = False AndAlso Regex.Match(s, "^\s*\[.*\]\s*$").Success Then
                If Section = s.Replace("[", "").Replace("]", "").Replace(" ", "").ToLowerInvariant() Then SectionFound = True
            ElseIf SectionFound = True Then
                ' The next section header ends the section, so its keys are not read as this one's.
                If Regex.Match(s, "^\s*\[.*\]\s*$").Success Then Exit For
                If s.Contains("=") Then
                    ' Splitting with a count of 2 breaks only at the first "=", so values may
                    ' themselves contain "=".
                    If Key = rx.Split(s, 2).GetValue(0).ToString.Trim.ToLowerInvariant Then
                        Output = rx.Split(s, 2).GetValue(1).ToString.Trim
                        ' An empty value gives the default, the same as a missing key.
                        If Output = vbNullString Then
                            Output = sDefault
                            Exit For
                        Else
                            ' Values are capped at 4096 characters before the numeric test.
                            If Output.Length > 4096 Then Output = Output.Substring(0, 4096)
                            If Numeric = True AndAlso IsNumeric(Output) = False Then
                                Return sDefault
                            End If
                            Exit For
                        End If
                    End If
                End If
            End If
        Next
        Return Output
    End Function

    Public Shared Function Resolve(ByVal input As String) As String
        Try
            If AlphaEx.Match(input).Success Then
                Return Dns.GetHostEntry(input).AddressList.GetValue(0).ToString
            Else
                Return input
            End If
        Catch
            Return "0.0.0.0"
        End Try
    End Function

    ''' <summary>
    ''' Builds a system identifier from the OS serial number, registered user, machine GUID, BIOS
    ''' serial and board serial. Any part that can't be read adds an empty string, so an identifier
    ''' is still produced. If hashing throws, the exception text is returned instead.
    ''' </summary>
    Public Function getmac()
        Dim SerialNumber As String = "", BIOSSerial As String = "", BoardSerial As String = "", OS_SN As String = "", RUser As String = ""
        Dim gid1 As String = ""
        Dim gid2 As String = ""

        getmac = "Could not get System Id"

        Try
            Using osSearcher As New ManagementObjectSearcher("root\CIMV2", "SELECT * FROM Win32_OperatingSystem")
                For Each os As ManagementObject In osSearcher.Get
                    SerialNumber = os.Item("SerialNumber").ToString
                    RUser = os.Item("RegisteredUser").ToString
                Next
            End Using
        Catch
        End Try

        Try
            ' The 64-bit registry view is tried first, and the 32-bit view is used only if it
            ' yields nothing. "default" is the fallback GetValue returns when the value is
            ' missing, and it is rejected below.
            Using regkey64 As RegistryKey = RegistryKey.OpenBaseKey(RegistryHive.LocalMachine, RegistryView.Registry64)
                Using regsubkey64 As RegistryKey = regkey64.OpenSubKey("SOFTWARE\Microsoft\Cryptography", RegistryKeyPermissionCheck.ReadSubTree)
                    Using MachineGuid64 As Object = regsubkey64.GetValue("MachineGuid", "default")
                        gid1 = MachineGuid64
                    End Using
                End Using
            End Using
        Catch
        End Try
        Try
            Using regkey32 As RegistryKey = RegistryKey.OpenBaseKey(RegistryHive.LocalMachine, RegistryView.Registry32)
                Using regsubkey32 As RegistryKey = regkey32.OpenSubKey("SOFTWARE\Microsoft\Cryptography", RegistryKeyPermissionCheck.ReadSubTree)
                    Using MachineGuid32 As Object = regsubkey32.GetValue("MachineGuid", "default")
                        gid2 = MachineGuid32
                    End Using
                End Using
            End Using
        Catch
        End Try
        If gid1 <> "" AndAlso gid1 <> "default" Then
            OS_SN = gid1
        ElseIf gid2 <> "" AndAlso gid2 <> "default" Then
            OS_SN = gid2
        End If

        Try
            Using Searcher As New ManagementObjectSearcher("SELECT * FROM Win32_BIOS")
                ' If WMI returns several rows, the serial from the last one is kept.
                For Each mo2 As ManagementObject In Searcher.Get()
                    BIOSSerial = mo2("SerialNumber")
                Next
            End Using
        Catch
        End Try
        Try
            Using Searcherb As New ManagementObjectSearcher("SELECT * FROM Win32_baseboard")
                For Each mo3 As ManagementObject In Searcherb.Get()
                    BoardSerial = mo3("SerialNumber")
                Next
            End Using
        Catch
        End Try

        Try
            ' Keeps the first 12 hex digits of the hash, in upper case, as the identifier.
            getmac = Generatehash(SerialNumber & RUser & OS_SN & BIOSSerial & BoardSerial).ToUpperInvariant.Substring(0, 12)
        Catch ex As Exception
            getmac = ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Encodes the text as ASCII, where characters outside ASCII become "?". It then hashes the
    ''' bytes and renders them as lowercase hex with the dashes removed.
    ''' </summary>
    Public Shared Function Generatehash(ByVal SourceText As String) As String
        Return BitConverter.ToString(getMd5Hash(Encoding.ASCII.GetBytes(SourceText))).Replace("-", "").ToLower()
    End Function

    ''' <summary>
    ''' Sets PreferredIP to an IPv4 address on an interface that is up and has a gateway other than
    ''' 0.0.0.0. The last qualifying address across all interfaces wins, and PreferredIP is left
    ''' unchanged if none qualifies.
    ''' </summary>
    Private Sub GetIPList()
        Dim nics As NetworkInterface() = NetworkInterface.GetAllNetworkInterfaces()
        For Each ni As NetworkInterface In nics
            Dim gatewayaddress As GatewayIPAddressInformation = Nothing
            If ni.GetIPProperties().GatewayAddresses.Count <> 0 Then gatewayaddress = ni.GetIPProperties().GatewayAddresses(0)
            For Each ip As UnicastIPAddressInformation In ni.GetIPProperties().UnicastAddresses
                If ip.Address.AddressFamily = System.Net.Sockets.AddressFamily.InterNetwork Then
                    Try
                        If ni.OperationalStatus = OperationalStatus.Up AndAlso gatewayaddress IsNot Nothing AndAlso gatewayaddress.Address.ToString() <> "0.0.0.0" Then
                            PreferredIP = ip.Address.ToString
                        End If
                    Catch
                    End Try
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Of the listed commands, only "StatusLabel" has any code; the others fall through and do
    ''' nothing. BeginInvoke posts SetMessage to the form's UI thread without waiting for it to run.
    ''' </summary>
    Public Shared Sub UpdateGUI(ByVal Command As String, ByVal Message As String, ByVal FormHandle As Form)
        Select Case Command
            Case "SetRegistration"
            Case "UnSetRegistration"
            Case "SetRRegistration"
            Case "UnSetRRegistration"
            Case "AddSession"
            Case "RemoveSession"
            Case "SetQuarantine"
            Case "UnSetQuarantine"
            Case "StatusLabel"
                FormHandle.BeginInvoke(New SetMessageCB(AddressOf SetMessage), Message)
                ' A message containing "not start" sets ServiceStatus to "Started". OldMessage
                ' keeps the last message sent.
                If Message.Contains("not start") Then
                    ServiceStatus = "Started"
                End If
                OldMessage = Message
        End Select
    End Sub

    ''' <summary>
    ''' Pads hour, minute and second to two digits on a 24-hour clock, so 9:05:07 becomes
    ''' "09:05:07".
    ''' </summary>
    Public Shared Function TimePart(ByVal MyTimeValue As Date) As String
        Return If(MyTimeValue.Hour < 10, "0" & MyTimeValue.Hour, MyTimeValue.Hour) & ":" & If(MyTimeValue.Minute < 10, "0" & MyTimeValue.Minute, MyTimeValue.Minute) & ":" & If(MyTimeValue.Second < 10, "0" & MyTimeValue.Second, MyTimeValue.Second)
    End Function

    ''' <summary>
    ''' The same rendering as Generatehash, but it takes raw bytes, so no ASCII conversion takes
    ''' place.
    ''' </summary>
    Private Function GeneratehashII(ByVal Source As Byte()) As String
        Return BitConverter.ToString(getMd5Hash(Source)).Replace("-", "").ToLower
    End Function

    ''' <summary>
    ''' Returns MiMD5's FingerPrint after it has been given the input bytes.
    ''' </summary>
    Private Shared Function getMd5Hash(ByVal input As Byte()) As Byte()
        Dim Hash As New MiMD5
        Hash.ValueAsByte = input
        Dim b() As Byte = Hash.FingerPrint
        Hash = Nothing
        Return b
    End Function

    ''' <summary>
    ''' Reads the service's StartMode through WMI. "Auto" is shown as "Automatic", and other modes
    ''' are shown as returned. The control is written only when its text differs, and any error,
    ''' such as a missing service, leaves it unchanged.
    ''' </summary>
    Public Sub GetStartupMode()
        Try
            Dim MyManagementPath As New System.Management.ManagementPath
            MyManagementPath.Server = Environment.MachineName
            MyManagementPath.NamespacePath = "root\CIMV2"
            MyManagementPath.RelativePath = "Win32_service.Name='BeltaraSMTP'"
            Dim MyObj As New ManagementObject(MyManagementPath)
            Dim StartMode As Object

            StartMode = MyObj.GetPropertyValue("StartMode")
            If StartMode.ToString.Trim = "Auto" And StartupMode.Text <> "Automatic" Then
                StartupMode.Text = "Automatic"
            ElseIf StartMode.ToString.Trim <> "Auto" And StartMode.ToString <> StartupMode.Text Then
                StartupMode.Text = StartMode.ToString

            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Runs only when the service button reads "Stop Service"; in that case the service is treated
    ''' as running, going by the UI alone. It fills CounterList with each counter's raw value, and
    ''' any exception shows its message in the status label.
    ''' </summary>
    Private Sub GetCounters(ByVal Reset As Object)
        CounterList.Items.Clear()
        If MyNewNTForm.ServiceControl.Text = "Stop Service" Then
            Try
                Dim myCounters As System.Diagnostics.PerformanceCounter
                Dim myCounterList As New ArrayList
                Dim mPCCategory As New PerformanceCounterCategory("BeltaraSMTP")
                Dim arrInstances() As String = mPCCategory.GetInstanceNames
                Dim myProcess() As Process = Process.GetProcessesByName("BeltaraSMTP")
                If myProcess.Length > 0 Then
                    ' Uses the start time of the first process found with that name.
                    StartupDate.Text = myProcess(0).StartTime
                Else
                    StartupDate.Text = "N/A"
                End If
                ' A category with no instance names is read without an instance; otherwise the
                ' counters of every instance are gathered.
                If arrInstances.Length = 0 Then
                    myCounterList.AddRange(mPCCategory.GetCounters())
                Else

                    For i = 0 To arrInstances.Length - 1
                        myCounterList.AddRange(mPCCategory.GetCounters(arrInstances(i)))
                    Next
                End If
                For Each myCounters In myCounterList

                    Dim SubList As ListViewItem = New ListViewItem()
                    ' A Reset of True zeroes every counter except those whose name contains
                    ' "emory".
                    If (Reset = True) AndAlso myCounters.CounterName.Contains("emory") = False Then
                        ' ReadOnly must be cleared before RawValue can be written.
                        myCounters.ReadOnly = False
                        myCounters.RawValue = 0
                    End If

                    ' Counters with " rate" in their name are shown in dark red.
                    If myCounters.CounterName.Contains(" rate") Then

                        SubList.ForeColor = Color.DarkRed
                    End If

                    SubList.Name = myCounters.CounterName
                    SubList.Text = myCounters.CounterName
                    SubList.SubItems.Add(myCounters.RawValue)
                    CounterList.Items.Add(SubList)
                Next

            Catch ex As Exception
                StatusLabel.Text = ex.Message
            End Try
        Else
            StartupDate.Text = "N/A"
            StatusLabel.Text = "BeltaraSMTP Service is not started."
        End If

    End Sub


End Class
