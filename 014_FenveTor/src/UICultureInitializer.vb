Imports Microsoft.Win32
Imports System.Threading
Imports System.Globalization

''' <summary>
''' Applies the Meridian client's language to the UI culture of the thread that first constructs an
''' instance with a language found.
''' </summary>
Public Class UICultureInitializer

    ''' <summary>
    ''' Shared across the process, so the resolved code is looked up once.
    ''' </summary>
    Shared stringCultureCode As String = Nothing

    'This is a representation of the returned language code from getLocalMachineMeridianLanguage() mapped to some valid .Net CultureInfo codes
    Shared localeDictionary As New Dictionary(Of String, String)() From {
     {"BRA", "pt-BR"},
     {"ENG", "en"},
     {"ESP", "es-ES"},
     {"FIN", "fi"},
     {"FRE", "fr"},
     {"GER", "de"},
     {"ITA", "it"},
     {"JAP", "ja"},
     {"POL", "pl"},
     {"RUS", "ru"},
     {"HAN", "ko-KR"},
     {"SWE", "sv"}
    }

    Public Shared Function GetLocalMachineMeridianLanguage() As String
        Try

            ' The machine value "Active Product" names the subkey that holds
            ' CurrentVersion\Language.
            Using cycokey As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\Cyco")

            If Not cycokey Is Nothing Then
                Dim productcode As String = CStr(cycokey.GetValue("Active Product")) 'List of known keys: "RWH", "RWHSQL", "IWH"

                If Not productcode Is Nothing Then
                    Using AMkey As RegistryKey = cycokey.OpenSubKey(productcode & "\CurrentVersion")

                    If Not AMkey Is Nothing Then
                        Dim language As String = CStr(AMkey.GetValue("Language"))

                        If Not String.IsNullOrEmpty(language) Then
                            Dim locale As String = String.Empty

                            ' ToUpper lets registry values such as "ger" match the upper-case
                            ' keys, giving "de".
                            If localeDictionary.TryGetValue(language.ToUpper(), locale) Then
                                Return locale
                            Else
                                'Avoid throwing an exception for a language not originally listed (hypothetical new language support).
                                'CAUTION! This condition must happen rarely.
                                Return Nothing
                            End If
                        End If
                    End If
                    End Using
                End If
            End If
            End Using

        Catch ex As Exception
            'Does not throw an exception if early passage through these initialization routines fails.  
            'This may happen when the Meridian ConfigurationWizard is running.
            'So, it keeps the default culture
        End Try
        Return Nothing
    End Function

    Public Shared Function GetCurrentUserMeridianLanguage() As String
        Try

            Using AMkey As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\Cyco\AutoManager Meridian\CurrentVersion")

            If Not AMkey Is Nothing Then
                Dim language As String = CStr(AMkey.GetValue("Language"))

                If Not String.IsNullOrEmpty(language) Then
                    Dim locale As String = String.Empty

                    If localeDictionary.TryGetValue(language.ToUpper(), locale) Then
                        Return locale
                    Else
                        'Avoid throwing an exception for a language not originally listed (hypothetical new language support).
                        'CAUTION! This condition must happen rarely.
                        Return Nothing
                    End If

                End If
            End If
            End Using
        Catch ex As Exception
            'Does not throw an exception if early passage through these initialization routines fails.  
            'This may happen when the Meridian ConfigurationWizard is running.
            'So, it keeps the default culture
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' The current user's setting wins. The machine-wide one is used only when the user has none or
    ''' it is unmapped.
    ''' </summary>
    Public Shared Function GetMeridianUICultureCode() As String
        'It is probably redundant in AM14.
        Dim str As String = GetCurrentUserMeridianLanguage
        If String.IsNullOrEmpty(str) Then
            str = GetLocalMachineMeridianLanguage()
        End If
        Return str
    End Function

    Public Sub New()
        ' For strings, = Nothing is also true for an empty string. While no language is found,
        ' each construction repeats the registry lookup. Once a code is set, later instances
        ' change no thread's culture.
        If stringCultureCode = Nothing Then

            stringCultureCode = GetMeridianUICultureCode()

            If Not String.IsNullOrEmpty(stringCultureCode) AndAlso System.Threading.Thread.CurrentThread.CurrentUICulture.Name <> stringCultureCode Then
                ' Codes come only from localeDictionary, so CultureInfo gets a known name. The
                ' assignment is skipped when the thread already uses it.
                System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo(stringCultureCode)
            End If
        End If
    End Sub
End Class
