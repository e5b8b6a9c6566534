' Defines the WCF contracts between a monitoring server and two kinds of session-based clients: a
' per-device agent (IEvtelinAgent with callback ICallBackEvtelinAgent) and a network probe
' (IEvtelinNetworkAgent with callback ICallBackEvtelinNetworkAgent). The client calls the service
' side to log on, reconnect and push results: monitor values, storage, CPU and memory statistics,
' interface counters, event queues and syslog packets. The server uses the callback side of the
' same session to send commands back to the client, such as WMI, SNMP, ping, service and process
' control, configuration changes and reboot. Device and InstallStateInfo are declared here, and
' the other payload types come from FGGeneral.
Imports System.ServiceModel
Imports System.Runtime.Serialization
Imports FGGeneral
''' <summary>
''' Serializable record of a device. It is returned in lists by the agent callback GetList.
''' DataContractSerializer only sends fields marked DataMember, so a new field without that
''' attribute never reaches the other side.
''' </summary>
<DataContract()> Public Class Device
    <DataMember()> Public Name As String
    <DataMember()> Public IP As String
    <DataMember()> Public sessionID As String
End Class
''' <summary>
''' Callback contract of IEvtelinAgent: the server calls these on a connected agent over that
''' agent's session. InstallStateInfo is declared as a known type so the serializer accepts it
''' wherever an operation carries it as a base or object-typed value.
''' </summary>
<ServiceContract(), ServiceKnownType(GetType(InstallStateInfo))> Public Interface ICallBackEvtelinAgent
    ''' <summary>
    ''' No operation in this callback contract is marked IsOneWay, so the server waits for the
    ''' agent's reply on every call, including the Sub operations. A slow or hung agent therefore
    ''' holds the calling server code until the binding's timeout.
    ''' </summary>
    <OperationContract()> Function GetTime() As String
    <OperationContract()> Function getAgentVersion() As String
    <OperationContract()> Function getAgentConfiguration() As FGGeneral.agenconfigurationClass
    <OperationContract()> Function UpdateAgentConfiguration(Configuration As FGGeneral.agenconfigurationClass) As Boolean
    <OperationContract()> Function UpdateConnectionTimeout(ConnectionTimeout As Integer, ReconnectTimer As Integer) As Boolean
    <OperationContract()> Function GetList() As List(Of Device)
    ''' <summary>
    ''' SetDeviceID is the operation through which the server hands a DeviceID string to a connected
    ''' agent. The service-side logon and reconnect operations then identify the agent by that kind
    ''' of value.
    ''' </summary>
    <OperationContract()> Function SetDeviceID(DeviceID As String) As Boolean
    <OperationContract()> Function AgentHostDiscovery() As List(Of FGGeneral.SNMPMonitorConfiguration)
    <OperationContract()> Function AgentHWInventory() As HWInventoryClass


    <OperationContract()> Function AgentPing() As Boolean
    <OperationContract()> Function WMIgetAllWindowsServicesFromDevice() As List(Of WindowsServiceInfo)
    <OperationContract()> Function WMIgetWindowsServiceStatusFromDevice(ServiceName As String) As WindowsServiceInfo
    <OperationContract()> Function WMIgetWindowsServiceStatusDetailFromDevice(ServiceName As String) As WindowsServiceInfo
    ''' <summary>
    ''' Stopping and starting a service return an Integer rather than a Boolean, so the caller gets
    ''' a status code to interpret instead of a plain success flag.
    ''' </summary>
    <OperationContract()> Function WMIStopWindowsServiceOnDevice(ServiceName As String) As Integer
    <OperationContract()> Function WMIStartWindowsServiceOnDevice(ServiceName As String) As Integer

    <OperationContract()> Function WMIgetAllProcessWithExeFromDevice() As List(Of ProcessInfo)
    <OperationContract()> Function WMIgetAllProcessFromDevice() As List(Of ProcessInfo)
    <OperationContract()> Function WMIgetAllProcessInformationFromDevice() As List(Of ProcessInfo)
    ''' <summary>
    ''' Both process-termination operations take the process identifier as a String, not a number.
    ''' </summary>
    <OperationContract()> Function WMIEndProcessTaskOnDevice(ProcessID As String) As Boolean
    <OperationContract()> Function WMIEndAllProcessTaskOnDevice(ProcessID As String) As Boolean
    <OperationContract()> Function WMIStartProcess(ProcessName As String, ProcessPath As String) As Boolean
    <OperationContract()> Function WMIGetStorageInformation(StorageDevice As String) As FGGeneral.StorageData
    <OperationContract()> Function WMIGetMemoryInformation() As FGGeneral.MemoryData
    <OperationContract()> Function WMIGetVirtualMemoryInformation() As FGGeneral.MemoryData
    <OperationContract()> Function WMIgetPerformanceClasses() As List(Of String)
    <OperationContract()> Function WMIgetPerformanceClassesAsWMIClassInformation() As List(Of WMIClassInformation)
    <OperationContract()> Function WMIgetPerformanceCountersFromClass(ClassName As String) As List(Of String)
    <OperationContract()> Function WMIgetPerformanceCountersFromClassAsWMICounterInformation(ClassName As String) As List(Of WMICounterInformation)
    <OperationContract()> Function WMIgetAllInstancesFromClass(ClassName As String) As List(Of String)
    <OperationContract()> Function WMIgetAllInterfaces() As List(Of SNMP_IfIndexOperationalStatus)
    <OperationContract()> Function WMIGetWindowsVersionInformation() As String
    ''' <summary>
    ''' UpdateAgent and SetUpdateAgentURL have no return value but are still request-reply. The
    ''' server blocks until the agent finishes handling them, and faults still come back to it.
    ''' </summary>
    <OperationContract()> Sub UpdateAgent()
    <OperationContract()> Sub SetUpdateAgentURL(URL As String)
    <OperationContract()> Function getDotNetVersions() As List(Of String)
    <OperationContract()> Function WMIgetAllInstalledSoftware() As List(Of InstalledSoftwareInfo)
    <OperationContract()> Function WMIgetAllInstalledHotFixes() As List(Of InstalledHotfixInfo)
    <OperationContract()> Function WMIRebootDevice(Enhanced As Boolean, Comment As String, Time As Integer) As Boolean
    <OperationContract()> Function WMIShutdownDevice(Enhanced As Boolean, Comment As String, Time As Integer) As Boolean

    ''' <summary>
    ''' WMIQuery returns a System.Data.DataSet directly. PowershellQuery returns
    ''' FGGeneral.DataSetData instead, so results of the two query paths arrive in different shapes.
    ''' </summary>
    <OperationContract()> Function WMIQuery(WMIQueryString As String) As DataSet
    <OperationContract()> Function PowershellQuery(Host As String, Cred As FGGeneral.DeviceCredential, QueryString As String, Snapins As ArrayList, AuthenticationType As String) As FGGeneral.DataSetData
    <OperationContract()> Function DiscoverHostResoucesPowerShellWindowsDHCP() As List(Of SNMPMonitorConfiguration)

    ''' <summary>
    ''' The empty-string defaults on the credential parameters are filled in only by VB callers
    ''' compiled against this interface. On the wire all four values are ordinary parameters.
    ''' </summary>
    <OperationContract()> Function getHTTPStatus(URL As String, Optional Username As String = "", Optional Password As String = "", Optional Domain As String = "") As FGGeneral.SNMP_Data
    <OperationContract()> Function getHTTPSStatus(URL As String, Optional Username As String = "", Optional Password As String = "", Optional Domain As String = "") As FGGeneral.SNMP_Data
    <OperationContract()> Function getFTPStatus(Server As String, Username As String, Password As String, Pasv As Boolean, Folder As String) As FGGeneral.SNMP_Data
    ''' <summary>
    ''' Of the status checks, only the TCP connect check also takes a DeviceID and an explicit
    ''' Timeout.
    ''' </summary>
    <OperationContract()> Function getTCPConnectStatus(DeviceID As String, Server As String, Port As Integer, Timeout As Integer) As FGGeneral.SNMP_Data

End Interface

''' <summary>
''' Callback contract of IEvtelinNetworkAgent. The server uses it to run SNMP, ping, DNS, LDAP,
''' WMI and syslog operations from the probe's point in the network.
''' </summary>
Public Interface ICallBackEvtelinNetworkAgent
    ''' <summary>
    ''' Every SNMP operation takes the target address, credential and timeout as arguments, so these
    ''' settings travel with each call rather than being configured once on the probe.
    ''' </summary>
    <OperationContract()> Function NetworkAgentSNMPget(IPAddress As String, SNMP_OID As String, Cred As FGGeneral.DeviceCredential, Timeout As Integer) As FGGeneral.SNMP_Data
    <OperationContract()> Function NetworkAgentSNMPset(IPAddress As String, SNMP_Values As List(Of FGGeneral.SNMP_Data_Value), Cred As FGGeneral.DeviceCredential, Timeout As Integer) As FGGeneral.SNMP_Data
    <OperationContract()> Function NetworkAgentSNMPgetArray(IPAddress As String, SNMPValues As List(Of FGGeneral.SNMP_Data_Value), Cred As FGGeneral.DeviceCredential, Timeout As Integer) As List(Of SNMP_Walk_Data)
    <OperationContract()> Function NetworkAgentSNMPgetnextArray(IPAddress As String, SNMPValues As List(Of FGGeneral.SNMP_Data_Value), Cred As FGGeneral.DeviceCredential, Timeout As Integer) As List(Of SNMP_Walk_Data)
    ''' <summary>
    ''' A walk also takes a SNMPWalkMethod, which lets the caller choose how the walk is carried
    ''' out. Results come back as a list of SNMP_Walk_Data, as with the array get operations.
    ''' </summary>
    <OperationContract()> Function NetworkAgentSNMPWalk(IPAddress As String, OID As String, Cred As FGGeneral.DeviceCredential, Timeout As Integer, Method As FGGeneral.SNMPWalkMethod) As List(Of SNMP_Walk_Data)
    <OperationContract()> Function NetworkAgentGetNetworkAgentVersion() As String
    <OperationContract()> Function NetworkAgentGetNetworkAgentConfiguration() As NetworkAgentConfigurationClass
    <OperationContract()> Function NetworkAgentSetNetworkAgentID(AgentID As String) As Boolean
    <OperationContract()> Function NetworkAgentgetDotNetVersions() As List(Of String)
    <OperationContract()> Function NetworkAgentAvailabilityPing(IPAddress As String, Timeout As Integer, Retries As Integer) As SNMP_Data
    <OperationContract()> Function NetworkAgentGetDNSName(IPAddress As String) As String
    <OperationContract()> Function NetworkAgentGetIPaddressFromDNS(DNSName As String) As String
    <OperationContract()> Function NetworkAgentPingArp(IPAddress As String) As PingReplyStatus
    <OperationContract()> Function NetworkAgentPing(IPAddress As String, Timeout As Integer) As PingReplyStatus
    <OperationContract()> Function NetworkAgentLdapQuery(Hostname As String, Timeout As Integer, Cred As FGGeneral.DeviceCredential, Optional Query As String = "", Optional BaseDN As String = "", Optional PropertiesToLoad As List(Of String) = Nothing) As FGGeneral.LDAPResults
    ''' <summary>
    ''' NetworkAgentDisconnect is request-reply like the rest of this contract, so the server waits
    ''' for the probe to answer before the call returns.
    ''' </summary>
    <OperationContract()> Sub NetworkAgentDisconnect()
    <OperationContract()> Function NetworkAgentWMIQuery(IPAddress As String, Credential As DeviceCredential, WMIQuery As String) As DataSet
    ''' <summary>
    ''' If callers omit the optional arguments, they get TTL 128, DontFragment False and MTUSize 0.
    ''' For example, NetworkAgentPingWithOptions(ip, 1000) sends exactly those three values.
    ''' </summary>
    <OperationContract()> Function NetworkAgentPingWithOptions(IPAddress As String, Timeout As Integer, Optional TTL As Integer = 128, Optional DontFragment As Boolean = False, Optional MTUSize As Integer = 0) As PingReplyStatus
    ''' <summary>
    ''' Syslog bindings are added as a full SyslogBinding object. Starting, stopping and removing a
    ''' binding refer to it only by its UUID string.
    ''' </summary>
    <OperationContract()> Function NetworkAgentStartSyslogServerBinding(BindingUUID As String) As Boolean
    <OperationContract()> Function NetworkAgentStopSyslogServerBinding(BindingUUID As String) As Boolean
    <OperationContract()> Function NetworkAgentAddSyslogServerBinding(Binding As FGGeneral.SyslogBinding) As Boolean
    <OperationContract()> Function NetworkAgentRemoveSyslogServerBinding(BindingUUID As String) As Boolean
    <OperationContract()> Function NetworkAgentGetSyslogServerBindingsAsList() As List(Of FGGeneral.SyslogBindingInfo)
    <OperationContract()> Function NetworkAgentGetSyslogLogConfigurationsAsList() As List(Of FGGeneral.SyslogLogConfiguration)
    ''' <summary>
    ''' Log configurations, unlike bindings, are removed by passing the whole SyslogLogConfiguration
    ''' object rather than an identifier.
    ''' </summary>
    <OperationContract()> Function NetworkAgentAddSyslogLogConfiguration(Logconf As FGGeneral.SyslogLogConfiguration) As Boolean
    <OperationContract()> Function NetworkAgentRemoveSyslogLogConfiguration(Logconf As FGGeneral.SyslogLogConfiguration) As Boolean
End Interface



''' <summary>
''' SessionMode.Required with a CallbackContract makes WCF demand a session-capable duplex binding.
''' Each agent's callback channel belongs to its own session, so commands reach only the agent whose
''' session is used.
''' </summary>
<ServiceContract(CallbackContract:=GetType(ICallBackEvtelinAgent), SessionMode:=SessionMode.Required)> Public Interface IEvtelinAgent
    ''' <summary>
    ''' AgentImAlive, AgentLogon and AgentReconnect identify the agent by DeviceID and IPAddress and
    ''' report success as a Boolean. AgentConnectFirstTime instead sends a Hostname and returns
    ''' nothing.
    ''' </summary>
    <OperationContract()> Function AgentImAlive(DeviceID As String, IPAddress As String) As Boolean
    <OperationContract()> Function AgentLogon(DeviceID As String, IPAddress As String) As Boolean
    <OperationContract()> Sub AgentConnectFirstTime(Hostname As String, IPAddress As String)
    <OperationContract()> Function AgentReconnect(DeviceID As String, IPAddress As String) As Boolean
    ''' <summary>
    ''' The event queue can be sent two ways. The request-reply form returns a Boolean and surfaces
    ''' faults. The IsOneWay form returns as soon as the message is sent, and the agent learns
    ''' nothing of server-side failures.
    ''' </summary>
    <OperationContract()> Function AgentSendEventDbQueue(DeviceID As String, IPAddress As String, Eventdata As FGGeneral.DbQueueData) As Boolean
    <OperationContract(IsOneWay:=True)> Sub AgentSendEventDbQueueOneWay(DeviceID As String, IPAddress As String, Eventdata As FGGeneral.DbQueueData)
    <OperationContract()> Sub AgentSendResponseTime(DeviceID As String, IPAddress As String, ResponseTime As Integer)
    <OperationContract()> Function Agent_getAllLoadedMonitors(DeviceID As String, IPAddress As String) As FGGeneral.SnmpMonitorList
    <OperationContract()> Function Agent_getAllLoadedInterfaces(DeviceID As String, IPAddress As String) As List(Of FGGeneral.SNMP_InterfaceTraffic)
    <OperationContract()> Sub Agent_UpdateMonitorStatus(DeviceID As String, IPAddress As String, MonitorConfiguration As FGGeneral.SNMPMonitorConfiguration)
    ''' <summary>
    ''' Agent_AddMonitorData identifies the monitor by a numeric monitorid and returns a Boolean.
    ''' Agent_AddMonitorData2 and Agent_AddNetworkMonitorData instead carry the whole
    ''' SNMPMonitorConfiguration and return nothing.
    ''' </summary>
    <OperationContract()> Function Agent_AddMonitorData(DeviceID As String, Device As Long, Timecollected As Long, monitorid As Long, value As Double, valuestr As String, dataloss As Integer, Optional responsetime As Integer = 0) As Boolean
    <OperationContract()> Sub Agent_AddMonitorData2(Datetime As Long, DeviceID As String, Device As Long, MonConf As FGGeneral.SNMPMonitorConfiguration, value As Double, valuestr As String, dataloss As Integer, responsetime As Integer)
    <OperationContract()> Sub Agent_AddNetworkMonitorData(Datetime As Long, DeviceID As String, Device As Long, MonConf As FGGeneral.SNMPMonitorConfiguration, MonData As FGGeneral.SNMP_Data)
    <OperationContract()> Function Agent_AddMonitorProcessData(DeviceID As String, IPAddress As String, Monitor As FGGeneral.SNMPMonitorConfiguration) As Boolean

    ''' <summary>
    ''' Each statistic comes in a pair of forms. The plain form identifies the device only by the
    ''' numeric Device. The form ending in 2 also passes the DeviceID string and the
    ''' SNMPMonitorConfiguration, and its signature matches in every other respect.
    ''' </summary>
    <OperationContract()> Sub Agent_WriteDataDeviceStorageUsageStatisticsToDB(DateTime As Long, Device As Long, monID As Integer, Total As Long, Used As Long, Free As Long, percentfree As Long, percentused As Long, loss As Integer)
    <OperationContract()> Sub Agent_WriteDataDeviceStorageUsageStatisticsToDB2(DateTime As Long, DeviceID As String, Device As Long, MonConf As FGGeneral.SNMPMonitorConfiguration, Total As Long, Used As Long, Free As Long, percentfree As Long, percentused As Long, loss As Integer)
    <OperationContract()> Sub Agent_WriteDataDeviceCPUPercentStatisticsToDB(DateTime As Long, Device As Long, Data As Integer)
    <OperationContract()> Sub Agent_WriteDataDeviceCPUPercentStatisticsToDB2(DateTime As Long, DeviceID As String, Device As Long, MonConf As FGGeneral.SNMPMonitorConfiguration, Data As Integer)
    <OperationContract()> Sub Agent_WriteDataDeviceMemUsageStatisticsToDB(DateTime As Long, Device As Long, Used As Long, Free As Long, Largest As Long)
    <OperationContract()> Sub Agent_WriteDataDeviceMemUsageStatisticsToDB2(DateTime As Long, DeviceID As String, Device As Long, MonConf As FGGeneral.SNMPMonitorConfiguration, Used As Long, Free As Long, Largest As Long)
    <OperationContract()> Sub Agent_WriteDataDeviceVirtualMemUsageStatisticsToDB(DateTime As Long, Device As Long, Used As Long, Free As Long, Largest As Long)
    <OperationContract()> Sub Agent_WriteDataDeviceVirtualMemUsageStatisticsToDB2(DateTime As Long, DeviceID As String, Device As Long, MonConf As FGGeneral.SNMPMonitorConfiguration, Used As Long, Free As Long, Largest As Long)

    <OperationContract()> Function Agent_SendWindowsServiceInfo(DeviceID As String, IPAddress As String, WindowsServiceInfo As List(Of FGGeneral.WindowsServiceInfo)) As Boolean
    <OperationContract()> Sub Agent_SendSystemUptime(DeviceID As String, IPAddress As String, SystemUptime As Long)
    ''' <summary>
    ''' Both this operation and NetworkAgentGetServerTime return a typed Date, so the DateTime value
    ''' and its Kind travel through the serializer rather than as formatted text.
    ''' </summary>
    <OperationContract()> Function AgentGetServerTime() As Date
    ''' <summary>
    ''' Every counter travels as a Double, so 64-bit counter values fit without Integer overflow.
    ''' However, Doubles lose exactness above 2^53 (9,007,199,254,740,992), so very large raw counts
    ''' arrive rounded to the nearest representable value.
    ''' </summary>
    <OperationContract()> Sub Agent_SendInterfaceCounters(DeviceID As String, MonitorTime As Date, ipaddress As String, Ifinterface As Integer, Timestamp_Sys100NS As Double, Timestamp_PerfTime As Double, Frequency_PerfTime As Double, Frequency_Sys100NS As Double, IfInOctets As Double, NodeIfOutOctets As Double, NodeIfInUcastPkts As Double, NodeIfInNUcastPkts As Double, NodeIfInDiscards As Double, NodeIfInErrors As Double, NodeIfInUnknownProtos As Double, NodeIfOutUcastPkts As Double, NodeIfOutNUcastPkts As Double, NodeIfOutDiscards As Double, NodeIfOutErrors As Double, NodeIfOutQlen As Double, Failed As Boolean, NodeAdminStatus As Integer, NodeOperStatus As Integer, NodeLastChange As Integer, StatusText As String, Speed As Double, InterfaceType As Integer)
End Interface

''' <summary>
''' Probe-to-server contract, paired with ICallBackEvtelinNetworkAgent for calls back to the
''' probe. As with the agent contract, the session carries the callback channel.
''' </summary>
<ServiceContract(CallbackContract:=GetType(ICallBackEvtelinNetworkAgent), SessionMode:=SessionMode.Required)> Public Interface IEvtelinNetworkAgent
    ''' <summary>
    ''' NetworkAgentLogon is request-reply and returns a Boolean, so the probe learns whether the
    ''' server accepted its NetworkAgentID and UniqeID pair.
    ''' </summary>
    <OperationContract()> Function NetworkAgentLogon(NetworkAgentID As String, UniqeID As String) As Boolean
    ''' <summary>
    ''' The first-time connection is one-way, so the probe gets neither a result nor a fault. Any
    ''' identifier it needs can arrive only through the callback contract, for example
    ''' NetworkAgentSetNetworkAgentID.
    ''' </summary>
    <OperationContract(IsOneWay:=True)> Sub NetworkAgentConnectFirstTime(Hostname As String, IPAddress As String, UniqeID As String)
    <OperationContract()> Function NetworkAgentGetServerTime() As Date
    ''' <summary>
    ''' Syslog packets are forwarded one-way, so the probe keeps receiving without waiting for the
    ''' server to process each packet.
    ''' </summary>
    <OperationContract(IsOneWay:=True)> Sub NetworkAgentSendSyslog(NetworkAgentID As String, SyslogData As FGGeneral.SyslogPacket)
End Interface

''' <summary>
''' Name:="InstallStateInfo" fixes the contract name, so renaming the VB type does not change what
''' appears on the wire. The type is also listed as a known type on ICallBackEvtelinAgent.
''' </summary>
<DataContract(Name:="InstallStateInfo")>
Public Enum InstallStateInfo
    ''' <summary>
    ''' With EnumMember, DataContractSerializer sends member names, not numbers. Renaming a member
    ''' therefore changes the wire format, and a value outside these six members fails to serialize.
    ''' For example, an InstallStateInfo holding 3 has no matching name and cannot be sent, even
    ''' though it sits between Advertised (1) and Installed (5).
    ''' </summary>
    <EnumMember()> Advertised = 1
    <EnumMember()> Absent = 2
    <EnumMember()> Installed = 5
    <EnumMember()> BadConfiguration = -6
    <EnumMember()> UsedInvalidArgument = -2
    <EnumMember()> UnKnownPackage = -1
End Enum
