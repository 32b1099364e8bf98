Imports System.IO
Imports System.Runtime.InteropServices

Namespace Security.WinTrust

    ''' <summary>
    ''' Checks a file's embedded Authenticode signature (used on the licence library before the
    ''' licence is trusted). On Windows this asks WinVerifyTrust in wintrust.dll. Elsewhere (Mono on
    ''' Linux) there is no such check, so no signature can be confirmed and the answer is False;
    ''' it is False as well for a file that is absent or unsigned.
    ''' </summary>
    Public NotInheritable Class WinTrust

        Private Sub New()
        End Sub

        Private Shared ReadOnly WINTRUST_ACTION_GENERIC_VERIFY_V2 As New Guid("00AAC56B-CD44-11d0-8CC2-00C04FC295EE")
        Private Const WTD_UI_NONE As UInteger = 2
        Private Const WTD_REVOKE_NONE As UInteger = 0
        Private Const WTD_CHOICE_FILE As UInteger = 1
        Private Const WTD_STATEACTION_IGNORE As UInteger = 0

        <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Unicode)>
        Private Structure WINTRUST_FILE_INFO
            Public cbStruct As UInteger
            Public pcwszFilePath As String
            Public hFile As IntPtr
            Public pgKnownSubject As IntPtr
        End Structure

        <StructLayout(LayoutKind.Sequential)>
        Private Structure WINTRUST_DATA
            Public cbStruct As UInteger
            Public pPolicyCallbackData As IntPtr
            Public pSIPClientData As IntPtr
            Public dwUIChoice As UInteger
            Public fdwRevocationChecks As UInteger
            Public dwUnionChoice As UInteger
            Public pFile As IntPtr
            Public dwStateAction As UInteger
            Public hWVTStateData As IntPtr
            Public pwszURLReference As IntPtr
            Public dwProvFlags As UInteger
            Public dwUIContext As UInteger
        End Structure

        <DllImport("wintrust.dll", ExactSpelling:=True, SetLastError:=False, CharSet:=CharSet.Unicode)>
        Private Shared Function WinVerifyTrust(ByVal hwnd As IntPtr, <MarshalAs(UnmanagedType.LPStruct)> ByVal pgActionID As Guid, ByVal pWVTData As IntPtr) As Integer
        End Function

        ''' <summary>True only when the operating system confirms the file's signature.</summary>
        Public Shared Function VerifyEmbeddedSignature(ByVal fileName As String) As Boolean
            If String.IsNullOrEmpty(fileName) OrElse Not File.Exists(fileName) Then Return False
            If Environment.OSVersion.Platform <> PlatformID.Win32NT Then Return False
            Dim pFile As IntPtr = IntPtr.Zero, pData As IntPtr = IntPtr.Zero
            Try
                Dim fi As New WINTRUST_FILE_INFO With {.cbStruct = CUInt(Marshal.SizeOf(GetType(WINTRUST_FILE_INFO))), .pcwszFilePath = fileName}
                pFile = Marshal.AllocHGlobal(Marshal.SizeOf(fi))
                Marshal.StructureToPtr(fi, pFile, False)
                Dim wd As New WINTRUST_DATA With {.cbStruct = CUInt(Marshal.SizeOf(GetType(WINTRUST_DATA))), .dwUIChoice = WTD_UI_NONE,
                    .fdwRevocationChecks = WTD_REVOKE_NONE, .dwUnionChoice = WTD_CHOICE_FILE, .pFile = pFile, .dwStateAction = WTD_STATEACTION_IGNORE}
                pData = Marshal.AllocHGlobal(Marshal.SizeOf(wd))
                Marshal.StructureToPtr(wd, pData, False)
                Return WinVerifyTrust(IntPtr.Zero, WINTRUST_ACTION_GENERIC_VERIFY_V2, pData) = 0
            Catch ex As Exception When TypeOf ex Is DllNotFoundException OrElse TypeOf ex Is EntryPointNotFoundException
                Return False
            Finally
                If pData <> IntPtr.Zero Then Marshal.DestroyStructure(pData, GetType(WINTRUST_DATA)) : Marshal.FreeHGlobal(pData)
                If pFile <> IntPtr.Zero Then Marshal.DestroyStructure(pFile, GetType(WINTRUST_FILE_INFO)) : Marshal.FreeHGlobal(pFile)
            End Try
        End Function
    End Class
End Namespace
