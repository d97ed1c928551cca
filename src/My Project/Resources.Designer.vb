Option Strict On
Option Explicit On

Namespace My.Resources

    ''' <summary>
    '''   ORCA API の要求データ(xml2)。Resources.resx の文字列を返す。
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("ORCA_Shinryokoi.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        Friend ReadOnly Property Shinryo_Get_Base() As String
            Get
                Return ResourceManager.GetString("Shinryo_Get_Base", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Shinryo_Get_Base_Dennum() As String
            Get
                Return ResourceManager.GetString("Shinryo_Get_Base_Dennum", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Hospital_Infomation_Get_Base() As String
            Get
                Return ResourceManager.GetString("Hospital_Infomation_Get_Base", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Nyuin_Get_Base() As String
            Get
                Return ResourceManager.GetString("Nyuin_Get_Base", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Nyuin_Get_Base3() As String
            Get
                Return ResourceManager.GetString("Nyuin_Get_Base3", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
