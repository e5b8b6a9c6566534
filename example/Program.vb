''' <summary>
''' A caller's first step: the operations WCF builds from the two service contracts, in each
''' direction, and a device list in its wire form.
''' </summary>
Module Program
    Sub Main()
        For Each Contract In {GetType(IEvtelinAgent), GetType(IEvtelinNetworkAgent)}.Select(AddressOf ContractDescription.GetContract)
            For Each Direction In {MessageDirection.Input, MessageDirection.Output}
                Console.WriteLine(If(Direction = MessageDirection.Input, $"{Contract.Name}: to the server", $"{Contract.Name}: back over {Contract.CallbackContractType.Name}"))
                For Each Operation In Contract.Operations.Where(Function(o) o.Messages(0).Direction = Direction)
                    Console.WriteLine($"  {Operation.Name}{If(Operation.IsOneWay, " (one-way)", "")}")
                Next
            Next
        Next
        Dim Devices As New List(Of Device) From {
            New Device With {.Name = "agent1", .IP = "127.0.0.1", .sessionID = "1"},
            New Device With {.Name = "agent2", .IP = "127.0.0.2", .sessionID = "2"}}
        Dim Settings As New Xml.XmlWriterSettings With {.Indent = True}
        Using Writer = Xml.XmlWriter.Create(Console.Out, Settings)
            Call New DataContractSerializer(Devices.GetType()).WriteObject(Writer, Devices)
        End Using
        Console.WriteLine()
    End Sub
End Module
