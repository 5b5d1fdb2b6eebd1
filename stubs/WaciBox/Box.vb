' A stand-in for the WACI box, not the device: it keeps the box's state (relays, digital and analog
' ports, serial and telnet loopbacks, IR groups, buzzer, events, actions, variables, log files, last
' failure) and computes each answer from the request, so the project's code can run without a box.
' Ports are numbered from 1, record indexes from 0. WaitOnChangeEvent's mask: 1 relays, 2 DIO.
Public Class Box

    Private Class Fault
        Inherits Exception
        Public ReadOnly Code As Integer
        Public Sub New(ByVal code As Integer, ByVal message As String)
            MyBase.New(message)
            Me.Code = code
        End Sub
    End Class

    Private Class Record
        Public Id, Parent As Integer
        Public Kind As String
        Public Fields As New Dictionary(Of String, String)
    End Class

    Private Const RelayCount As Integer = 8, DioCount As Integer = 8, AdCount As Integer = 4
    Private Const SerialCount As Integer = 2, IrCount As Integer = 2
    Private Const MaxVolt As Double = 5, MaxDigit As Double = 1023

    ''' <summary>
    ''' The fields that the Params fill, in order: a kind's own for Add and Set, else the named part.
    ''' </summary>
    Private Shared ReadOnly Writes As New Dictionary(Of String, String()) From {
        {"Event", Split("Name Type Concurrent Source Match")},
        {"Action", Split("Name Type Delay DutyCycle StopAfter Port Output")},
        {"Variable", Split("Name Type Default Value Persist")},
        {"IR", Split("Name Make Model Remote Comment Commands")},
        {"Schedule", Split("SchRecurType SchMaskOrDay SchMonth SchYear SchRecurEveryN SchHour SchMinute SchSecond")},
        {"Host", {"Host"}}, {"Group", {"Group"}}}
    ''' <summary>
    ''' The fields that a new record holds besides, with their first values.
    ''' </summary>
    Private Shared ReadOnly Starts As New Dictionary(Of String, String) From {
        {"Event", "Group= Host= NetCard=1 SchClockType=0 SchRecurType=0 SchMaskOrDay=0 SchMonth=0 SchYear=0 SchRecurEveryN=0 SchHour=0 SchMinute=0 SchSecond=0"},
        {"Action", "Host="}, {"Variable", "Group="}, {"IR", ""}}

    Private ReadOnly Folder, Password As String
    Private ReadOnly Relays(RelayCount), DioModes(DioCount) As Integer ' DioModes: -1 input, 0 closed, 1 open
    Private ReadOnly Levels(AdCount) As Double
    Private ReadOnly Buffers As New Dictionary(Of String, String)
    Private ReadOnly Records As New List(Of Record)
    Private NextId As Integer = 1
    Private Buzzer, RelayChanges, DioChanges, LogCursor, LastCode As Integer
    Private Enabled As Boolean = True
    Private LastString As String = "", LastExtended As String = ""

    Public Sub New(ByVal folder As String, ByVal password As String)
        Me.Folder = folder
        Me.Password = password
        Directory.CreateDirectory(folder)
        For i As Integer = 1 To DioCount
            DioModes(i) = -1
        Next
        Add("Action", Add("Event", 0, {"myEvent", "0", "0", "", ""}).Id, {"relay 1 on", "0", "0", "1", "0", "1", "1"})
        Add("Variable", 0, {"myVariable", "0", "0", "0", "0"})
        Add("IR", 0, {"VCR", "Stand-in", "VCR-1", "Universal", "the stand-in's own group", "play,stop"})
    End Sub

    ''' <summary>
    ''' Serves one request (its fields as sent) and returns the reply text.
    ''' </summary>
    Public Function Answer(ByVal fields As Dictionary(Of String, String), ByVal host As String) As String
        Dim method As String = ""
        fields.TryGetValue("method", method)
        Dim request As String = String.Join(", ", fields.Where(Function(f) f.Key <> "method").Select(Function(f) f.Key & "=" & f.Value))
        Dim reply As String = "status=1"
        Try
            Dim values() As String
            If method = "Time_Sleep" OrElse method.StartsWith("Net_PostHtmlData") Then
                values = Serve(method, fields, host) ' these wait, so other calls go on meanwhile
            Else
                SyncLock Me
                    values = Serve(method, fields, host)
                End SyncLock
            End If
            For i As Integer = 0 To values.Length - 1
                reply &= "&response" & (i + 1) & "=" & WebUtility.UrlEncode(values(i))
            Next
        Catch ex As Exception
            Dim code As Integer = If(TypeOf ex Is Fault, CType(ex, Fault).Code, 2)
            SyncLock Me
                LastCode = code
                LastString = method & ": " & ex.Message
                LastExtended = "Request: " & request
            End SyncLock
            reply = "status=0&faultCode=" & code & "&response1=" & WebUtility.UrlEncode(ex.Message) & "&response2=" & WebUtility.UrlEncode(LastExtended)
        End Try
        Console.WriteLine(method & "(" & request & ") -> " & reply)
        Return reply
    End Function

    Private Function Serve(ByVal method As String, ByVal fields As Dictionary(Of String, String), ByVal host As String) As String()
        Dim P As Func(Of Integer, String) =
            Function(n As Integer) As String
                Dim value As String = Nothing
                If Not fields.TryGetValue("Param" & n, value) Then Throw New Fault(2, "Param" & n & " is missing")
                Return value
            End Function
        Dim Channel As Func(Of String) = Function() method.Substring(0, 6) & Port(P(1), If(method.StartsWith("Serial"), SerialCount, 1))
        Select Case method
            Case "GetLastErrorCode" : Return {CStr(LastCode)}
            Case "GetLastErrorString" : Return {LastString}
            Case "GetLastExtendedErrorString" : Return {LastExtended}
            Case "GetFirmwareVersion" : Return {"WaciBox stand-in 1.0"}
            Case "GetMachineType" : Return {"99"}
            Case "ValidatePassword" : Return {Bit(P(1) = Password)}
            Case "Time_Sleep"
                Thread.Sleep(CInt(Num(P(1))))
                Return {"1"}
            Case "Time_GetDate"
                Dim t As DateTime = DateTime.Now
                Return {String.Join(",", t.Year, t.Month, t.Day, t.Hour, t.Minute, t.Second, t.Millisecond)}
            Case "AllState_Get"
                Return Relays.Skip(1).Concat(Enumerable.Range(1, DioCount).Select(AddressOf Dio)).Select(Function(v) CStr(v)).ToArray()
            Case "Net_GetNetCardCount" : Return {"1"}
            Case "Net_GetIPAddress" : Return {host}
            Case "Net_GetSubnetMask" : Return {"255.255.255.0"}
            Case "Net_GetIPAddressEx"
                Port(P(1), 1)
                Return {host}
            Case "Net_GetSubnetMaskEx"
                Port(P(1), 1)
                Return {"255.255.255.0"}
            Case "Net_PostHtmlData" : Return {Post(P(1), P(2))}
            Case "Net_PostHtmlDataEx"
                Port(P(1), 1)
                NoExpression(P(3))
                Return {Post(P(2), P(4))}
            Case "Net_SendMail" : Return {Mail("From To Cc Bcc Subject", 1, P, P(6))}
            Case "Net_SendMailEx"
                Port(P(1), 1)
                NoExpression(P(10))
                Return {Mail("From To Cc Bcc Errors-To Return-Receipt-To Comments Subject", 2, P, P(11))}
            Case "Serial_GetPortCount" : Return {CStr(SerialCount)}
            Case "Serial_GetSettings" : Return {"port " & Port(P(1), SerialCount) & ": 9600,N,8,1"}
            Case "Serial_Send", "Telnet_Send"
                Dim ch As String = Channel()
                Buffers(ch) = Buffered(ch) & P(2)
                Return {CStr(P(2).Length)}
            Case "Serial_Read", "Telnet_Read"
                Dim ch As String = Channel()
                Dim text As String = Buffered(ch)
                Buffers(ch) = ""
                Return {text}
            Case "Serial_ReadBufferCount", "Telnet_ReadBufferCount" : Return {CStr(Buffered(Channel()).Length)}
            Case "Serial_ClearReadBuffer", "Telnet_ClearReadBuffer"
                Buffers(Channel()) = ""
                Return {"1"}
            Case "Relay_GetPortCount" : Return {CStr(RelayCount)}
            Case "Relay_GetState" : Return {CStr(Relays(Port(P(1), RelayCount)))}
            Case "Relay_On", "Relay_Off"
                SetRelay(Port(P(1), RelayCount), If(method = "Relay_On", 1, 0))
                Return {"1"}
            Case "DIO_GetPortCount" : Return {CStr(DioCount)}
            Case "DIO_Read" : Return {CStr(Dio(Port(P(1), DioCount)))}
            Case "DIO_IsOutput" : Return {Bit(DioModes(Port(P(1), DioCount)) >= 0)}
            Case "DIO_IsPulledUp" : Return {Bit(DioModes(Port(P(1), DioCount)) < 0)}
            Case "DIO_OutputMode_Close", "DIO_OutputMode_Open"
                Dim n As Integer = Port(P(1), DioCount)
                Dim before As Integer = Dio(n)
                DioModes(n) = If(method.EndsWith("Open"), 1, 0)
                If Dio(n) <> before Then Changed(DioChanges)
                Return {"1"}
            Case "Buzzer_GetState" : Return {CStr(Buzzer)}
            Case "Buzzer_On", "Buzzer_Off"
                Buzzer = If(method = "Buzzer_On", 1, 0)
                Return {"1"}
            Case "AD_GetPortCount" : Return {CStr(AdCount)}
            Case "AD_MinVoltage", "AD_MinDigital"
                Port(P(1), AdCount)
                Return {"0"}
            Case "AD_MaxVoltage"
                Port(P(1), AdCount)
                Return {Text(MaxVolt)}
            Case "AD_MaxDigital"
                Port(P(1), AdCount)
                Return {Text(MaxDigit)}
            Case "AD_SetVoltage", "AD_SetDigital"
                Levels(Port(P(1), AdCount)) = Num(P(2)) * If(method = "AD_SetDigital", MaxVolt / MaxDigit, 1)
                Return {"1"}
            Case "AD_ReadVoltage" : Return {Text(Levels(Port(P(1), AdCount)))}
            Case "AD_ReadDigital" : Return {Text(Math.Round(Levels(Port(P(1), AdCount)) * MaxDigit / MaxVolt))}
            Case "AD_DigitalToVoltage"
                Port(P(1), AdCount)
                Return {Text(Num(P(2)) * MaxVolt / MaxDigit)}
            Case "IR_GetPortCount" : Return {CStr(IrCount)}
            Case "IR_SendCommand", "IR_SendCommandEx"
                Port(P(1), IrCount)
                If Not Named(Scope("IR"), P(2), "IR group").Fields("Commands").Split(","c).Contains(P(3)) Then
                    Throw New Fault(4, "IR command '" & P(3) & "' is not in group '" & P(2) & "'")
                End If
                Return {"1"}
            Case "IR_SendData"
                Port(P(1), IrCount)
                If Not RegularExpressions.Regex.IsMatch(P(3), "^[0-9A-Fa-f]+$") Then Throw New Fault(2, "IR data '" & P(3) & "' is not hexadecimal")
                Return {"1"}
            Case "IR_ListAllGroups" : Return {String.Join(",", Scope("IR").Select(Function(g) g.Fields("Name")))}
            Case "IR_ListAllCommandsInGroup" : Return {Named(Scope("IR"), P(1), "IR group").Fields("Commands")}
            Case "IR_ListAllCommands"
                Return (From g In Scope("IR") From c In g.Fields("Commands").Split(","c) Select g.Fields("Name") & "." & c).ToArray()
            Case "IsEventManagerEnabled" : Return {Bit(Enabled)}
            Case "EnableEventManager"
                Enabled = P(1) = "1" OrElse P(1).ToLower() = "true"
                Return {"1"}
            Case "WaitOnChangeEvent" : Return {CStr(WaitOnChange(CInt(Num(P(1))), CInt(Num(P(2)))))}
            Case "TriggerEventByName"
                If Not Enabled Then Throw New Fault(5, "the event manager is disabled")
                For Each action As Record In Scope("Action", Named(Scope("Event"), P(1), "event").Id)
                    If action.Fields("Type") = "0" Then SetRelay(Port(action.Fields("Port"), RelayCount), If(action.Fields("Output") = "0", 0, 1))
                Next
                Return {"1"}
            Case "Log_Write"
                NoExpression(P(2))
                Dim file As String = LogPath(P(1))
                Dim text As String = If(IO.File.Exists(file), IO.File.ReadAllText(file), "") & P(3)
                Dim max As Integer = CInt(Num(P(4)))
                If max > 0 AndAlso text.Length > max Then text = text.Substring(text.Length - max)
                IO.File.WriteAllText(file, text)
                Return {"1"}
            Case "Log_ReadFile"
                Dim text As String = IO.File.ReadAllText(ExistingLog(P(1)))
                Return {text.Substring(0, Math.Min(text.Length, CInt(Num(P(2)))))}
            Case "Log_ClearFile"
                IO.File.WriteAllText(ExistingLog(P(1)), "")
                Return {"1"}
            Case "Log_FirstFile", "Log_NextFile"
                If method = "Log_FirstFile" Then LogCursor = 0
                Dim files() As String = Directory.GetFiles(Folder, If(P(1) = "", "*", P(1))).Select(AddressOf Path.GetFileName).OrderBy(Function(f) f).ToArray()
                LogCursor += 1
                Return {If(LogCursor <= files.Length, files(LogCursor - 1), "")}
            Case "AssignVariable"
                NoExpression(P(2))
                Named(Scope("Variable"), P(1), "variable").Fields("Value") = P(3)
                Return {"1"}
        End Select
        If method.StartsWith("IR_GetGroup") Then Return {Field(Named(Scope("IR"), P(1), "IR group"), method.Substring(11), method)}
        Dim m As RegularExpressions.Match = RegularExpressions.Regex.Match(method, "^(Add|Set|Get|Delete|Clone|Move)(Event|Action|Variable)(.*)$")
        If Not m.Success Then Throw New Fault(1, method & " is not served by the stand-in")
        Return Keep(m.Groups(1).Value, m.Groups(2).Value, m.Groups(3).Value, P, method)
    End Function

    ''' <summary>
    ''' Events, actions and variables: the name's verb, kind and rest choose the records and fields.
    ''' </summary>
    Private Function Keep(ByVal verb As String, ByVal kind As String, ByVal part As String, ByVal P As Func(Of Integer, String), ByVal method As String) As String()
        ' First the records the call works in (an event's actions, or all of a kind), then the one it
        ' names, counting the Params that the choice took.
        Dim parent As Integer = 0, used As Integer = 0
        Dim within As List(Of Record) = Scope(kind)
        If kind = "Action" AndAlso {"ByEvId", "ByEvName", "ByIdx", "ByName", "Count", "Ids"}.Contains(part) Then
            parent = If(part = "ByEvName", Named(Scope("Event"), P(1), "event"), ById("Event", P(1))).Id
            within = Scope(kind, parent)
            used = 1
        End If
        Dim rec As Record = Nothing
        If part = "ByName" Then
            rec = Named(within, P(used + 1), kind)
            used += 1
        ElseIf part = "ByIdx" Then
            Dim index As Integer = CInt(Num(P(used + 1)))
            If index < 0 OrElse index >= within.Count Then Throw New Fault(4, kind & " index " & index & " does not exist")
            rec = within(index)
            used += 1
        ElseIf Not {"", "ByEvId", "ByEvName", "Count", "Ids"}.Contains(part) Then
            rec = ById(kind, P(1))
            used = 1
        End If
        Select Case verb
            Case "Add"
                Return {CStr(Add(kind, parent, Enumerable.Range(used + 1, Writes(kind).Length).Select(P).ToArray()).Id)}
            Case "Set"
                If part = "Option" Then
                    rec.Fields("Option" & P(2)) = P(3)
                Else
                    Dim names As IEnumerable(Of String) = Writes(If(Writes.ContainsKey(part), part, kind))
                    If part = "ByName" Then names = names.Skip(1)
                    Fill(rec, names.ToArray(), Enumerable.Range(used + 1, names.Count()).Select(P).ToArray())
                End If
                Return {"1"}
            Case "Delete"
                Records.RemoveAll(Function(r) r Is rec OrElse (r.Kind = "Action" AndAlso kind = "Event" AndAlso r.Parent = rec.Id))
                Return {"1"}
            Case "Clone"
                Dim copy As Record = Add(kind, rec.Parent, {P(3)})
                For Each pair As KeyValuePair(Of String, String) In rec.Fields.Where(Function(f) f.Key <> "Name")
                    copy.Fields(pair.Key) = pair.Value
                Next
                If P(2) <> "0" Then
                    For Each action As Record In Scope("Action", rec.Id)
                        Add("Action", copy.Id, {}).Fields = New Dictionary(Of String, String)(action.Fields)
                    Next
                End If
                Return {CStr(copy.Id)}
            Case "Move"
                Dim other As Integer = within.IndexOf(rec) + If(P(3) = "0", -1, 1)
                If other < 0 OrElse other >= within.Count Then Throw New Fault(3, "the action can't move past the end of the list")
                Dim i As Integer = Records.IndexOf(rec), j As Integer = Records.IndexOf(within(other))
                Records(i) = Records(j)
                Records(j) = rec
                Return {"1"}
        End Select
        Select Case part
            Case "ByName", "ByIdx" : Return {CStr(rec.Id)}
            Case "Count" : Return {CStr(within.Count)}
            Case "Ids" : Return within.Select(Function(r) CStr(r.Id)).ToArray()
            Case "Info" : Return rec.Fields.Values.ToArray()
            Case "IdxById" : Return {CStr(within.IndexOf(rec))}
            Case "Option" : Return {If(rec.Fields.ContainsKey("Option" & P(2)), rec.Fields("Option" & P(2)), "0")}
        End Select
        Return {Field(rec, part, method)}
    End Function

    Private Function Add(ByVal kind As String, ByVal parent As Integer, ByVal values() As String) As Record
        Dim rec As New Record With {.Id = NextId, .Kind = kind, .Parent = parent}
        NextId += 1
        Fill(rec, Writes(kind), Enumerable.Repeat("", Writes(kind).Length).ToArray())
        For Each pair As String In Starts(kind).Split(" "c).Where(Function(s) s <> "")
            rec.Fields(pair.Split("="c)(0)) = pair.Split("="c)(1)
        Next
        Fill(rec, Writes(kind), values)
        Records.Add(rec)
        Return rec
    End Function

    Private Shared Sub Fill(ByVal rec As Record, ByVal names() As String, ByVal values() As String)
        For i As Integer = 0 To Math.Min(names.Length, values.Length) - 1
            rec.Fields(names(i)) = values(i)
        Next
    End Sub

    Private Shared Function Field(ByVal rec As Record, ByVal name As String, ByVal method As String) As String
        If Not rec.Fields.ContainsKey(name) Then Throw New Fault(1, method & " is not served by the stand-in")
        Return rec.Fields(name)
    End Function

    Private Function Scope(ByVal kind As String, Optional ByVal parent As Integer = -1) As List(Of Record)
        Return Records.FindAll(Function(r) r.Kind = kind AndAlso (parent < 0 OrElse r.Parent = parent))
    End Function

    Private Function ById(ByVal kind As String, ByVal id As String) As Record
        Dim rec As Record = Records.Find(Function(r) r.Kind = kind AndAlso CStr(r.Id) = id)
        If rec Is Nothing Then Throw New Fault(4, kind & " id " & id & " does not exist")
        Return rec
    End Function

    Private Shared Function Named(ByVal scope As List(Of Record), ByVal name As String, ByVal what As String) As Record
        Dim rec As Record = scope.Find(Function(r) r.Fields("Name") = name)
        If rec Is Nothing Then Throw New Fault(4, what & " '" & name & "' does not exist")
        Return rec
    End Function

    Private Shared Function Port(ByVal text As String, ByVal count As Integer) As Integer
        Dim n As Double = Num(text)
        If n < 1 OrElse n > count OrElse n <> Math.Floor(n) Then Throw New Fault(3, "port " & text & " is out of range 1 to " & count)
        Return CInt(n)
    End Function

    Private Shared Function Num(ByVal text As String) As Double
        Dim value As Double
        If Not Double.TryParse(text, NumberStyles.Float, CultureInfo.InvariantCulture, value) Then Throw New Fault(2, "'" & text & "' is not a number")
        Return value
    End Function

    Private Shared Function Text(ByVal value As Double) As String
        Return value.ToString(CultureInfo.InvariantCulture)
    End Function

    Private Shared Function Bit(ByVal value As Boolean) As String
        Return If(value, "1", "0")
    End Function

    Private Shared Sub NoExpression(ByVal flag As String)
        If flag = "1" Then Throw New Fault(5, "the stand-in evaluates no expression")
    End Sub

    Private Function Dio(ByVal port As Integer) As Integer
        Return If(DioModes(port) < 0, 1, DioModes(port)) ' an input is pulled up
    End Function

    Private Function Buffered(ByVal channel As String) As String
        Return If(Buffers.ContainsKey(channel), Buffers(channel), "")
    End Function

    Private Sub SetRelay(ByVal port As Integer, ByVal state As Integer)
        If Relays(port) = state Then Exit Sub
        Relays(port) = state
        Changed(RelayChanges)
    End Sub

    Private Sub Changed(ByRef counter As Integer)
        counter += 1
        Monitor.PulseAll(Me)
    End Sub

    ''' <summary>
    ''' Waits, with the lock let go, until a relay (mask 1) or DIO level (mask 2) changes, or the time
    ''' is up (0).
    ''' </summary>
    Private Function WaitOnChange(ByVal mask As Integer, ByVal timeout As Integer) As Integer
        Dim relaysBefore As Integer = RelayChanges, dioBefore As Integer = DioChanges
        Dim deadline As DateTime = DateTime.Now.AddMilliseconds(timeout)
        Do
            Dim seen As Integer = (If(RelayChanges <> relaysBefore, 1, 0) Or If(DioChanges <> dioBefore, 2, 0)) And mask
            Dim left As Double = (deadline - DateTime.Now).TotalMilliseconds
            If seen <> 0 OrElse left <= 0 Then Return seen
            Monitor.Wait(Me, CInt(Math.Ceiling(left)))
        Loop
    End Function

    Private Shared Function Post(ByVal url As String, ByVal data As String) As String
        Using client As New WebClient()
            Return client.UploadString(url, data)
        End Using
    End Function

    ''' <summary>
    ''' Writes the message to the outbox folder: the headers from the Params starting at first.
    ''' </summary>
    Private Function Mail(ByVal headers As String, ByVal first As Integer, ByVal P As Func(Of Integer, String), ByVal body As String) As String
        Dim outbox As String = Path.Combine(Folder, "outbox")
        Directory.CreateDirectory(outbox)
        Dim names() As String = headers.Split(" "c)
        Dim message As String = String.Join(vbCrLf, names.Select(Function(name, i) name & ": " & P(first + i))) & vbCrLf & vbCrLf & body
        IO.File.WriteAllText(Path.Combine(outbox, (Directory.GetFiles(outbox).Length + 1) & ".txt"), message)
        Return "1"
    End Function

    Private Function LogPath(ByVal name As String) As String
        Return Path.Combine(Folder, name.Substring(name.LastIndexOfAny({"\"c, "/"c}) + 1))
    End Function

    Private Function ExistingLog(ByVal name As String) As String
        If Not IO.File.Exists(LogPath(name)) Then Throw New Fault(4, "log file '" & name & "' does not exist")
        Return LogPath(name)
    End Function
End Class
