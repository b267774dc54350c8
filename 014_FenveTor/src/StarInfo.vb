' Works out this vault's place in a star topology when it is constructed. With no hub share the
' vault stays NoStar and Offline. Otherwise it becomes Spoke, or Hub when the hub share matches
' this vault's own share name ignoring case. The results are exposed read-only.
Imports FenveTor.InnoCielo.Meridian.Extensions
''' <summary>
''' Star topology settings of this vault
''' </summary>
Public Class StarInfo
    Private _hubShareName As String = String.Empty
    Private _star As Star = Star.NoStar
    Private _mode As StarModeType = StarModeType.Offline

    Public Sub New(ByVal ext As IBCExtensionHost)
        _hubShareName = GetHubShare(ext)
        Dim thisShare As String = GetThisVaultShareName(ext)

        If Not String.IsNullOrEmpty(_hubShareName) Then
            _star = Star.Spoke
            If String.Equals(_hubShareName, thisShare, StringComparison.InvariantCultureIgnoreCase) Then
                _star = Star.Hub
            End If

            ' This call resets the StarMode vault argument to 0 before the argument is read. A
            ' value of 1 selects DesignH, and any value other than 0 or 1 leaves the mode Offline.
            Script_StarTopologySettings(ext)

            Dim syncmode As Integer = Convert.ToInt32(ext.ScriptObjects.Vault.Arguments.Item("ALLALIOStarSettings_StarMode"))
            If syncmode.Equals(0) Then
                _mode = StarModeType.Offline
            ElseIf syncmode.Equals(1) Then
                _mode = StarModeType.DesignH
            End If
        End If
    End Sub

    Public ReadOnly Property Config As Star
        Get
            Return _star
        End Get
    End Property

    Public ReadOnly Property HubShareName As String
        Get
            Return _hubShareName
        End Get
    End Property

    Public ReadOnly Property StarMode As StarModeType
        Get
            Return _mode
        End Get
    End Property

End Class
