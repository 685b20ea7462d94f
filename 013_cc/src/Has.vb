Imports System.Reflection
Imports Microsoft.Win32
Imports cc.NorlaRix

Public Module Has
    ''' <summary>Check if an Office Application is installed.</summary>
    ''' <param name="nComponent"></param>
    ''' <returns></returns>
    Public Function OfficeApplication(ByVal nComponent As cc.NorlaRix.Office.MSOfficeComponent) As Boolean
        ' Relies on enum values 0 to 4 matching this order. Outside that range Choose returns
        ' Nothing.
        Dim FBName As String = Choose(CInt(nComponent) + 1, "Access.Application", "Excel.Application", "Outlook.Application", "PowerPoint.Application", "Word.Application")
        Dim Key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.ClassesRoot
        ' Only tests that the program's key exists under HKEY_CLASSES_ROOT; nothing is
        ' started.
        Using SubKey As Microsoft.Win32.RegistryKey = Key.OpenSubKey(FBName)
            Return (SubKey IsNot Nothing)
        End Using
    End Function
    Public Function SameSign(ByVal Value1 As Decimal, ByVal Value2 As String) As Boolean
        ' Value2 must convert with CDec under the current culture, or the call throws.
        Return cc.NorlaRix.Numeric.Number.HasSameSign(Value1, CDec(Value2))
    End Function
    ''' <summary> If List has at least one element. </summary>
    ''' <param name="List">ArrayList or something implements IList.</param>
    ''' <returns>True if the list exists and Count greather than 0.</returns>
    Public Function Items(ByVal List As System.Collections.IList) As Boolean
        Return (List IsNot Nothing) AndAlso (List.Count > 0)
    End Function
    ''' <summary> If List has at least one element. </summary>
    ''' <param name="List">Data.DataRowCollection or Data.DataTableCollection or another data collection.</param>
    ''' <returns>True if the list exists and Count greather than 0.</returns>
    Public Function Items(ByVal List As System.Data.InternalDataCollectionBase) As Boolean
        Return (List IsNot Nothing) AndAlso (List.Count > 0)
    End Function


    ''' <summary> Check if Value has more decimals then Decimals set. </summary>
    ''' <param name="Decimals">How decimals to check.</param>
    ''' <returns>Check if the decimals are more then Decimals.
    ''' If passed Decimals are -1 chech if has at least one decimal.</returns>
    ''' <remarks>To apply for Currency in Italy use 2.</remarks>
    Public Function MoreDecsThen(ByVal Value As Decimal, ByVal Decimals As Integer) As Boolean
        ' The fraction is scaled by 10^Decimals and compared with its floor. With 1.25, 1
        ' decimal gives 2.5 (True) and 2 decimals give 25 (False). With -1 any fraction is
        ' True; otherwise False is returned.
        If (Value - System.Math.Floor(Value)) * CDec(System.Math.Pow(10, Decimals)) <> System.Math.Floor((Value - System.Math.Floor(Value)) * CDec(System.Math.Pow(10, Decimals))) Then
            Return True
        End If
    End Function
End Module
