Option Strict On
Option Explicit On

Namespace My.Resources

    ''' <summary>
    ''' The project's resources from My Project\Resources.resx: the two value-pool lists that
    ''' resetvars loads into Dict.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        ''' <summary>The ResourceManager for the embedded MATHSprint.Resources.resources.</summary>
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("MATHSprint.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        ''' <summary>Culture used for lookups; Nothing means the current UI culture.</summary>
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        ''' <summary>Numeric pools, lines "key|v1,v2,..." ending in CR-LF (Resources\DictionaryNumericData.txt).</summary>
        Friend ReadOnly Property DictionaryNumericData() As String
            Get
                Return ResourceManager.GetString("DictionaryNumericData", resourceCulture)
            End Get
        End Property

        ''' <summary>Text pools, lines "key|v1,v2,..." ending in CR-LF (Resources\DictionaryTextData.txt).</summary>
        Friend ReadOnly Property DictionaryTextData() As String
            Get
                Return ResourceManager.GetString("DictionaryTextData", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
