''' <summary>
''' The rules that every wrapper rests on: the reply parser, the status rule, the failure values, empty
''' lists and an unreachable box.
''' </summary>
Public Class RuleTests
    Inherits BoxTest

    ''' <summary>
    ''' Reply pairs split on "&amp;". "a=1=2" yields "1", the part between the first and second "=".
    ''' Plus becomes a space and %41 becomes "A". "%2541" is decoded only once, to "%41". A lone
    ''' trailing % stays as it is, so "f=%41%" gives "A%".
    ''' </summary>
    <Fact> Public Sub Parser_SplitsDecodesOnceAndMarksAbsentKeys()
        Dim reply As New LoadVars()
        reply.ResultText = "status=1&no-value&a=1=2&b=x+y%41&c=%2B%25&d=%2541&e=&f=%41%"
        reply.load()
        Dim read As Func(Of String, String) =
            Function(name As String) As String
                Dim value As String = Nothing
                reply.ReadReturn(name, value)
                Return value
            End Function
        Assert.Equal({"1", "1", "x yA", "+%", "%41", "", "A%"}, {read("status"), read("a"), read("b"), read("c"), read("d"), read("e"), read("f")})
        ' A pair with no "=" reads the same as an absent key and gives the not-found text instead
        ' of a value.
        Assert.Equal("500 Return parameter was not found.", read("no-value"))
        Assert.Equal("500 Return parameter was not found.", read("missing"))
    End Sub

    ''' <summary>
    ''' Status "2", "00", "false" or no status at all each count as success and return response1 as
    ''' 7. Only "status=0" gives -1 and an Error carrying the fault code, method and both response
    ''' texts.
    ''' </summary>
    <Fact> Public Sub Status_OnlyExactlyZeroIsAFailure()
        For Each status As String In {"status=2&", "status=00&", "status=false&", ""}
            Using box As New Replier(status & "response1=7")
                Waci.IPAddress = box.Address
                Assert.Equal(7, Waci.Relay.GetState(1))
            End Using
        Next
        Assert.Empty(Errors)
        Using box As New Replier("status=0&faultCode=9&response1=refused&response2=by+rule")
            Waci.IPAddress = box.Address
            ' Probing the refusing Replier already raised an Error of its own, so the list is
            ' cleared first.
            Errors.Clear()
            Assert.Equal(-1, Waci.Relay.GetState(1))
        End Using
        Dim e As Jalvivex.WACI.ErrorArgs = Assert.Single(Errors)
        Assert.Equal({"9", "Relay_GetState", "refused", "by rule"}, {CStr(e.ErrorCode), e.Method, e.Message, e.Description})
    End Sub

    <Fact> Public Sub RefusedCalls_GiveTheFailureValueAfterError()
        Assert.Equal(-1, Waci.Relay.GetState(99))
        Assert.Equal("", Waci.Logs.ReadFile("none", 5))
        Assert.False(Waci.Relay.On(99))
        Assert.Null(Waci.Events.GetEventInfo(999))
        Assert.Equal(-1, Waci.Events.GetEventByName("none"))
        Assert.Equal("", Waci.Variables.ReadVariable("none"))
        Assert.Equal({"Relay_GetState", "Log_ReadFile", "Relay_On", "GetEventInfo", "GetEventByName", "GetVariableByName", "GetVariableValue"},
                     Errors.Select(Function(e) e.Method))
    End Sub

    ''' <summary>
    ''' Port 3 gives 0 and Nothing without an Error, and nothing reaches the buffers of ports 1 or
    ''' 2.
    ''' </summary>
    <Fact> Public Sub SerialPortsPast2_SendNothing()
        Assert.Equal(0, Waci.Serial.Send(3, "lost"))
        Assert.Null(Waci.Serial.Read(3))
        Assert.Equal(0, Waci.Serial.ReadBufferCount(1) + Waci.Serial.ReadBufferCount(2))
        Assert.Empty(Errors)
    End Sub

    ''' <summary>
    ''' A "status=1" reply with no items makes every list call return Nothing rather than an empty
    ''' array.
    ''' </summary>
    <Fact> Public Sub ListCalls_GiveNothingWhenTheBoxAnswersNoItems()
        Using box As New Replier("status=1")
            Waci.IPAddress = box.Address
            Assert.Null(Waci.General.AllState_Get())
            Assert.Null(Waci.IR.ListAllCommands())
            Assert.Null(Waci.Events.GetEventIds())
            Assert.Null(Waci.Events.GetEventInfo(1))
            Assert.Null(Waci.Actions.GetActionIds(1))
            Assert.Null(Waci.Actions.GetActionInfo(1))
        End Using
    End Sub

    ''' <summary>
    ''' With nothing listening, the call returns the absent-key text and neither throws nor raises
    ''' Error.
    ''' </summary>
    <Fact> Public Sub UnreachableBox_GivesTheAbsentKeyTextAndNoException()
        Waci.IPAddress = DeadAddress()
        Assert.Equal("500 Return parameter was not found.", Waci.General.GetFirmwareVersion())
        Assert.Empty(Errors)
    End Sub
End Class
