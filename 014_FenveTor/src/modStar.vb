Imports FenveTor.InnoCielo.Meridian.Extensions
''' <summary>
''' Global variables
''' </summary>
Module modStar

    Public startop As StarInfo

    ''' <summary>
    ''' Initialize default external config vars
    ''' </summary>
    Public Sub Script_StarTopologySettings(ByVal ext As IBCExtensionHost)
        'Initialize mode to offline
        ext.ScriptObjects.Vault.Arguments.Item("ALLALIOStarSettings_StarMode") = 0
        'Getting Star filename scrip settings...
        Try
            ' The mode argument is set to 0 (offline) before this call, so it stays offline if the
            ' evaluation fails. Any error here is swallowed.
            Dim starfilename = ext.ScriptObjects.EvaluateScriptExpression("StarTopologySettings")

        Catch ex As Exception
        End Try
    End Sub

End Module
