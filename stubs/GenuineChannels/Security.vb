' Stand-in for the Genuine Channels library: zero-proof login. While a SecurityContextKeeper is
' open on a thread, its calls carry the login and a hash of the password in the call context.
Imports System.Runtime.Remoting.Messaging
Imports System.Security.Cryptography
Imports System.Text
Imports Belikov.GenuineChannels.Security.ZeroProofAuthorization

Namespace Security
    Public NotInheritable Class SecuritySessionServices
        Private Sub New()
        End Sub

        Friend Const CallContextSlot As String = "Belikov.GenuineChannels.Security.ZpaCredentials"
        Private Shared m_Keys As New Dictionary(Of String, KeyProvider_ZpaClient)

        Public Shared Sub SetGlobalKey(ByVal p_Name As String, ByVal p_KeyProvider As KeyProvider_ZpaClient)
            SyncLock m_Keys
                m_Keys(p_Name) = p_KeyProvider
            End SyncLock
        End Sub

        Friend Shared Function GetGlobalKey(ByVal p_Name As String) As KeyProvider_ZpaClient
            SyncLock m_Keys
                Return m_Keys(p_Name)
            End SyncLock
        End Function

        ''' <summary>
        ''' On the server, inside a call: returns the login the call carries once its proof fits the
        ''' password that p_PasswordOf gives for that login (Nothing for an unknown login).
        ''' </summary>
        Public Shared Function CheckLogin(ByVal p_PasswordOf As Func(Of String, String)) As String
            Dim credentials As ZpaCredentials = TryCast(CallContext.GetData(CallContextSlot), ZpaCredentials)
            If credentials IsNot Nothing Then
                Dim password As String = p_PasswordOf(credentials.Login)
                If password IsNot Nothing AndAlso ZpaCredentials.Prove(credentials.Login, password) = credentials.Proof Then Return credentials.Login
            End If
            Throw New GenuineExceptions.PasswordKnowledgeIsNotProved()
        End Function
    End Class

    Public Class SecuritySessionParameters
        Public Sub New(ByVal p_Name As String)
            Name = p_Name
        End Sub

        Public ReadOnly Property Name As String
    End Class

    Public Class SecurityContextKeeper
        Implements IDisposable

        Public Sub New(ByVal p_Parameters As SecuritySessionParameters)
            Dim keyProvider As KeyProvider_ZpaClient = SecuritySessionServices.GetGlobalKey(p_Parameters.Name)
            CallContext.SetData(SecuritySessionServices.CallContextSlot, New ZpaCredentials(keyProvider.Login, ZpaCredentials.Prove(keyProvider.Login, keyProvider.Password)))
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            CallContext.FreeNamedDataSlot(SecuritySessionServices.CallContextSlot)
        End Sub
    End Class

    <Serializable()> _
    Friend Class ZpaCredentials
        Implements ILogicalThreadAffinative

        Public ReadOnly Login As String
        Public ReadOnly Proof As String

        Public Sub New(ByVal p_Login As String, ByVal p_Proof As String)
            Login = p_Login
            Proof = p_Proof
        End Sub

        Public Shared Function Prove(ByVal p_Login As String, ByVal p_Password As String) As String
            Using sha As SHA256 = SHA256.Create()
                Return Convert.ToBase64String(sha.ComputeHash(Encoding.UTF8.GetBytes(p_Login & ":" & p_Password)))
            End Using
        End Function
    End Class
End Namespace

Namespace Security.ZeroProofAuthorization
    Public Enum ZpaFeatureFlags
        None
    End Enum

    Public Class KeyProvider_ZpaClient
        Public Sub New(ByVal p_Flags As ZpaFeatureFlags, ByVal p_Login As String, ByVal p_Password As String)
            Login = p_Login
            Password = p_Password
        End Sub

        Public Property Login As String
        Public Property Password As String
    End Class
End Namespace
