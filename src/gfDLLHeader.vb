Imports System.Runtime.InteropServices
''' <summary>
''' Declarations of dsp.dll exports under their stdcall-decorated names; each call loads the DLL and
''' passes arguments through unchanged.
''' </summary>
Friend Module gfDLLHeader
    <DllImport("dsp.dll", CharSet:=System.Runtime.InteropServices.CharSet.Ansi, SetLastError:=True, ExactSpelling:=True, EntryPoint:="get_GetLevelDSP_memaddress@0")> _
    Public Function get_GetLevelDSP_memaddress() As Integer
    End Function
    <DllImport("dsp.dll", CharSet:=System.Runtime.InteropServices.CharSet.Ansi, SetLastError:=True, ExactSpelling:=True, EntryPoint:="GetRMSLevel@12")> _
    Public Sub GetRMSLevel(ByVal Streamhandle As Integer, ByRef levelLeft As Integer, ByRef levelRight As Integer)
    End Sub
    ''' <summary>
    ''' SetLastError lets callers read the native error code with Marshal.GetLastWin32Error
    ''' afterwards.
    ''' </summary>
    <DllImport("dsp.dll", CharSet:=System.Runtime.InteropServices.CharSet.Ansi, SetLastError:=True, ExactSpelling:=True, EntryPoint:="get_BalanceDSP_memaddress@0")> _
    Public Function get_BalanceDSP_memaddress() As Integer
    End Function
    <DllImport("dsp.dll", CharSet:=System.Runtime.InteropServices.CharSet.Ansi, SetLastError:=True, ExactSpelling:=True, EntryPoint:="get_GainDSP_memaddress@0")> _
    Public Function get_GainDSP_memaddress() As Integer
    End Function
    <DllImport("dsp.dll", CharSet:=System.Runtime.InteropServices.CharSet.Ansi, SetLastError:=True, ExactSpelling:=True, EntryPoint:="get_RemoveVocalsDSP_memaddress@0")> _
    Public Function get_RemoveVocalsDSP_memaddress() As Integer
    End Function
    <DllImport("dsp.dll", CharSet:=System.Runtime.InteropServices.CharSet.Ansi, SetLastError:=True, ExactSpelling:=True, EntryPoint:="get_MakeMonoDSP_memaddress@0")> _
    Public Function get_MakeMonoDSP_memaddress() As Integer
    End Function
    <DllImport("dsp.dll", CharSet:=System.Runtime.InteropServices.CharSet.Ansi, SetLastError:=True, ExactSpelling:=True, EntryPoint:="GetLevelDSP@20")> _
    Public Sub GetLevelDSP(ByVal handle As Integer, ByVal channel As Integer, ByVal buffer As Integer, ByVal length As Integer, ByVal user As Integer)
    End Sub
End Module
