Partial Public NotInheritable Class Server
    ''' <summary>
    ''' Machine fingerprint stored in a registration. For a customer's own machine, the Friend
    ''' fields hold HashInfo hashes, which MatchLicense compares with hashes of the current
    ''' hardware.
    ''' </summary>
    Public Structure MachineData
        Public MachineName As String
        Public WorkstationId As String
        Friend Domain As String
        Public OSVerion As String
        Friend WindowsSerialNumber As String
        Friend WindowsInstallDate As String
        Friend WindowsIdentifyingNumber As String
        Friend BootDiskId As String
        Friend MACAddress As String
        Friend MainBoard As String
        Friend ProcessorId As String
    End Structure

    ''' <summary>
    ''' Intention is written as the text of the Short and read back through IntegerValue.
    ''' </summary>
    Public Structure RegistrationData
        Public Id As String
        Public [Date], ChangeDate As Date
        Public Intention As Short
        Public Machine As MachineData
    End Structure
End Class
