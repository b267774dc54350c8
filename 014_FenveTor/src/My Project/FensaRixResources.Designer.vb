Option Strict On
Option Explicit On

Namespace My.Resources

    ''' <summary>
    ''' Strongly typed access to the FensaRixResources strings (FensaRixResources.resx).
    ''' </summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Friend Class FensaRixResources

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("FenveTor.FensaRixResources", GetType(FensaRixResources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        Friend Shared ReadOnly Property An_error_occured_format() As String
            Get
                Return ResourceManager.GetString("An_error_occured_format", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CAPTION_Show_Folders() As String
            Get
                Return ResourceManager.GetString("CAPTION_Show_Folders", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Folder_Folder() As String
            Get
                Return ResourceManager.GetString("Folder_Folder", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property No_workspaces() As String
            Get
                Return ResourceManager.GetString("No_workspaces", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Not_accessible() As String
            Get
                Return ResourceManager.GetString("Not_accessible", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Root_folder() As String
            Get
                Return ResourceManager.GetString("Root_folder", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Uri_format_exception() As String
            Get
                Return ResourceManager.GetString("Uri_format_exception", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Uri_format_exception_2() As String
            Get
                Return ResourceManager.GetString("Uri_format_exception_2", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property User_failed_to_issue_1() As String
            Get
                Return ResourceManager.GetString("User_failed_to_issue_1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property User_failed_to_issue_2() As String
            Get
                Return ResourceManager.GetString("User_failed_to_issue_2", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
