''' <summary>
''' Reports the machine's available and total physical and virtual memory. Each function returns the
''' matching My.Computer.Info value, which is given in bytes.
''' </summary>
Module mPlatform

    Public Function GetAvailablePhysicalMem() As Long
        Return My.Computer.Info.AvailablePhysicalMemory
    End Function

    Public Function GetTotalPhysicalMem() As Long
        Return My.Computer.Info.TotalPhysicalMemory
    End Function

    Public Function GetAvailableVirtualMem() As Long
        Return My.Computer.Info.AvailableVirtualMemory
    End Function
    Public Function GetTotalVirtualMem() As Long
        Return My.Computer.Info.TotalVirtualMemory
    End Function
End Module
