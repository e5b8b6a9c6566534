''' <summary>
''' One test for each job of the library, through the contracts as WCF and the
''' DataContractSerializer load them.
''' </summary>
Public Class ContractTests

    ''' <summary>
    ''' Single throws when no operation or more than one has that name, so a misspelled or missing
    ''' operation fails the test at once rather than yielding Nothing.
    ''' </summary>
    Private Shared Function Operation(Contract As ContractDescription, Name As String) As OperationDescription
        Return Contract.Operations.Single(Function(o) o.Name = Name)
    End Function

    ''' <summary>
    ''' Writes Value with a serializer built for Type and KnownTypes, hands the written XML back
    ''' through Xml for text checks, then reads the same bytes back with the same serializer.
    ''' </summary>
    Private Shared Function RoundTrip(Value As Object, Type As Type, KnownTypes As IEnumerable(Of Type), ByRef Xml As String) As Object
        Dim Serializer As New DataContractSerializer(Type, KnownTypes)
        Using Stream As New IO.MemoryStream()
            Serializer.WriteObject(Stream, Value)
            Xml = Text.Encoding.UTF8.GetString(Stream.ToArray())
            ' Rewinds after writing; otherwise ReadObject would start at the end of the stream.
            Stream.Position = 0
            Return Serializer.ReadObject(Stream)
        End Using
    End Function

    <Fact> Sub AgentSessionCarriesCallbackAndOneWayQueue()
        Dim Contract = ContractDescription.GetContract(GetType(IEvtelinAgent))
        Assert.Equal(SessionMode.Required, Contract.SessionMode)
        Assert.Equal(GetType(ICallBackEvtelinAgent), Contract.CallbackContractType)
        ' A first message with direction Output marks an operation the server calls on the
        ' callback contract, so PowershellQuery runs server to agent while AgentLogon runs agent
        ' to server.
        Assert.Equal(MessageDirection.Output, Operation(Contract, "PowershellQuery").Messages(0).Direction)
        Assert.Equal(MessageDirection.Input, Operation(Contract, "AgentLogon").Messages(0).Direction)
        Assert.True(Operation(Contract, "AgentSendEventDbQueueOneWay").IsOneWay)
        Assert.False(Operation(Contract, "AgentSendEventDbQueue").IsOneWay)
    End Sub

    <Fact> Sub NetworkAgentSessionLoadsCallbackWithoutItsOwnAttribute()
        Dim Contract = ContractDescription.GetContract(GetType(IEvtelinNetworkAgent))
        Assert.Equal(SessionMode.Required, Contract.SessionMode)
        Assert.Equal(GetType(ICallBackEvtelinNetworkAgent), Contract.CallbackContractType)
        Assert.Equal(MessageDirection.Output, Operation(Contract, "NetworkAgentSNMPWalk").Messages(0).Direction)
        Assert.True(Operation(Contract, "NetworkAgentConnectFirstTime").IsOneWay)
        Assert.True(Operation(Contract, "NetworkAgentSendSyslog").IsOneWay)
        Assert.False(Operation(Contract, "NetworkAgentLogon").IsOneWay)
    End Sub

    <Fact> Sub DeviceListRoundTripsUnderItsWireNames()
        Dim Devices As New List(Of Device) From {
            New Device With {.Name = "host1", .IP = "127.0.0.1", .sessionID = "s1"},
            New Device With {.Name = "host2", .IP = "127.0.0.2", .sessionID = "s2"}}
        Dim Xml As String = Nothing
        ' No known types are needed because the declared type is the list's own runtime type.
        Dim Back = DirectCast(RoundTrip(Devices, Devices.GetType(), {}, Xml), List(Of Device))
        Assert.Contains("<IP>127.0.0.2</IP>", Xml)
        Assert.Contains("<Name>host1</Name>", Xml)
        Assert.Contains("<sessionID>s2</sessionID>", Xml)
        ' Comparing the whole name sequence also checks that the order survives, host1 first.
        Assert.Equal({"host1", "host2"}, Back.Select(Function(d) d.Name))
        Assert.Equal("127.0.0.2", Back(1).IP)
        Assert.Equal("s1", Back(0).sessionID)
    End Sub

    <Fact> Sub InstallerStatesTravelAsObjectWithDeclaredKnownTypes()
        ' Inherit False reads only the attributes declared directly on the callback interface.
        Dim KnownTypes = GetType(ICallBackEvtelinAgent).GetCustomAttributes(GetType(ServiceKnownTypeAttribute), False).
            Cast(Of ServiceKnownTypeAttribute)().Select(Function(a) a.Type)
        Dim Xml As String = Nothing
        ' Declaring Object as the root makes the serializer name the runtime enum type in i:type,
        ' and KnownTypes must contain InstallStateInfo for that to be written and read back.
        Dim Back = RoundTrip(InstallStateInfo.BadConfiguration, GetType(Object), KnownTypes, Xml)
        Assert.Contains("i:type=""a:InstallStateInfo""", Xml)
        Assert.Contains(">BadConfiguration<", Xml)
        Assert.Equal(InstallStateInfo.BadConfiguration, Back)
        ' The installer reports an installed product as 5.
        Assert.Equal(InstallStateInfo.Installed, RoundTrip(CType(5, InstallStateInfo), GetType(Object), KnownTypes, Xml))
        ' The numeric value crosses as its member name, not as the digit.
        Assert.Contains(">Installed<", Xml)
    End Sub
End Class
