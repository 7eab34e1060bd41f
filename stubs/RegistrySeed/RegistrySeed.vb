' Stands in for the registry values Windows itself would hold under HKEY_LOCAL_MACHINE: writes them
' into Mono's registry (as root, so LocalMachine can be written). The processor keys
' (HARDWARE\DESCRIPTION\System\CentralProcessor\<n>, one per core) come from this machine's
' /proc/cpuinfo; the other keys from registry.txt beside this program, or the file given as argument.
Imports Microsoft.Win32
Imports System.IO

Module RegistrySeed
    Function Main(args As String()) As Integer
        SeedProcessors()
        SeedFile(If(args.Length > 0, args(0), Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "registry.txt")))
        Return 0
    End Function

    ''' <summary>
    ''' One CentralProcessor subkey per "processor" block, with the name, identifier and MHz Windows shows.
    ''' An Arm block has no name, vendor or MHz: both strings take the form Windows on Arm shows, from the
    ''' CPU architecture, part, variant and revision, and the MHz comes from cpufreq where it exists, else 0.
    ''' </summary>
    Private Sub SeedProcessors()
        Const sKey As String = "HARDWARE\DESCRIPTION\System\CentralProcessor"
        Registry.LocalMachine.DeleteSubKeyTree(sKey, False)
        Dim sBlocks As String() = File.ReadAllText("/proc/cpuinfo").Split({vbLf & vbLf}, StringSplitOptions.RemoveEmptyEntries)
        Dim myProcessors As List(Of Dictionary(Of String, String)) = sBlocks.Select(Function(sBlock) sBlock.Split(CChar(vbLf)).Where(Function(s) s.Contains(":")).
                ToDictionary(Function(s) s.Substring(0, s.IndexOf(":")).Trim, Function(s) s.Substring(s.IndexOf(":") + 1).Trim)).
                Where(Function(d) d.ContainsKey("processor")).ToList
        For i As Integer = 0 To myProcessors.Count - 1
            Dim facts As Dictionary(Of String, String) = myProcessors(i)
            Using myCpu As RegistryKey = Registry.LocalMachine.CreateSubKey(sKey & "\" & i)
                If facts.ContainsKey("vendor_id") Then
                    myCpu.SetValue("ProcessorNameString", facts("model name"))
                    myCpu.SetValue("Identifier", If(facts("vendor_id") = "GenuineIntel", "Intel64", "AMD64") &
                                   " Family " & facts("cpu family") & " Model " & facts("model") & " Stepping " & facts("stepping"))
                    ' Windows names it "~MHz" and ignores case; Mono's value names keep case, so the seed
                    ' spells it as PcReader reads it.
                    myCpu.SetValue("~mhz", CInt(Val(facts("cpu MHz"))), RegistryValueKind.DWord)
                Else
                    ' e.g. "ARMv8 (64-bit) Family 8 Model D0C Revision 301": part 0xd0c, variant 0x3, revision 1.
                    Dim sIdentifier As String = "ARMv" & facts("CPU architecture") & " (" & If(Environment.Is64BitOperatingSystem, "64", "32") &
                        "-bit) Family " & facts("CPU architecture") & " Model " & Hex(Convert.ToInt32(facts("CPU part"), 16)) &
                        " Revision " & Hex(Convert.ToInt32(facts("CPU variant"), 16) << 8 Or CInt(facts("CPU revision")))
                    myCpu.SetValue("ProcessorNameString", sIdentifier)
                    myCpu.SetValue("Identifier", sIdentifier)
                    Dim sMaxFreq As String = "/sys/devices/system/cpu/cpu" & facts("processor") & "/cpufreq/cpuinfo_max_freq"
                    myCpu.SetValue("~mhz", If(File.Exists(sMaxFreq), CInt(Val(File.ReadAllText(sMaxFreq)) / 1000), 0), RegistryValueKind.DWord)
                End If
            End Using
        Next
    End Sub

    ''' <summary>
    ''' "[key]" lines name a key under HKEY_LOCAL_MACHINE, "name=value" lines its values; a value
    ''' written "hex:0A1B..." is binary.
    ''' </summary>
    Private Sub SeedFile(sFile As String)
        Dim myKey As RegistryKey = Nothing
        For Each sLine As String In File.ReadAllLines(sFile).Select(Function(s) s.Trim)
            If sLine.StartsWith("[") Then
                myKey?.Close()
                myKey = Registry.LocalMachine.CreateSubKey(sLine.Trim("["c, "]"c))
            ElseIf myKey IsNot Nothing AndAlso sLine.Contains("=") Then
                Dim sName As String = sLine.Substring(0, sLine.IndexOf("="))
                Dim sValue As String = sLine.Substring(sLine.IndexOf("=") + 1)
                If sValue.StartsWith("hex:") Then
                    myKey.SetValue(sName, Enumerable.Range(0, (sValue.Length - 4) \ 2).Select(Function(i) Convert.ToByte(sValue.Substring(4 + 2 * i, 2), 16)).ToArray, RegistryValueKind.Binary)
                Else
                    myKey.SetValue(sName, sValue)
                End If
            End If
        Next
        myKey?.Close()
    End Sub
End Module
