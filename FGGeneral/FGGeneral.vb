' The shared data types that the agent and probe contracts carry as parameters and results.
' The contracts read none of their members, so each is an empty class here; WCF carries a
' public class with no members as a data contract.
Public Class agenconfigurationClass
End Class
Public Class SNMPMonitorConfiguration
End Class
Public Class HWInventoryClass
End Class
Public Class WindowsServiceInfo
End Class
Public Class ProcessInfo
End Class
Public Class StorageData
End Class
Public Class MemoryData
End Class
Public Class WMIClassInformation
End Class
Public Class WMICounterInformation
End Class
Public Class SNMP_IfIndexOperationalStatus
End Class
Public Class InstalledSoftwareInfo
End Class
Public Class InstalledHotfixInfo
End Class
Public Class DeviceCredential
End Class
Public Class DataSetData
End Class
Public Class SNMP_Data
End Class
Public Class SNMP_Data_Value
End Class
Public Class SNMP_Walk_Data
End Class
Public Class SNMPWalkMethod
End Class
Public Class NetworkAgentConfigurationClass
End Class
Public Class PingReplyStatus
End Class
Public Class LDAPResults
End Class
Public Class SyslogBinding
End Class
Public Class SyslogBindingInfo
End Class
Public Class SyslogLogConfiguration
End Class
Public Class DbQueueData
End Class
Public Class SnmpMonitorList
End Class
Public Class SNMP_InterfaceTraffic
End Class
Public Class SyslogPacket
End Class
