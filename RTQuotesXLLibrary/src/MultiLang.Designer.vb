<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"), _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
Friend Class MultiLang

    Private Shared resourceMan As Global.System.Resources.ResourceManager

    Private Shared resourceCulture As Global.System.Globalization.CultureInfo

    Friend Sub New()
        MyBase.New()
    End Sub

    '''<summary>
    '''  Returns the cached ResourceManager instance used by this class.
    '''</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
        Get
            If Object.ReferenceEquals(resourceMan, Nothing) Then
                Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("RTQuotesXLLibrary.MultiLang", GetType(MultiLang).Assembly)
                resourceMan = temp
            End If
            Return resourceMan
        End Get
    End Property

    '''<summary>
    '''  Overrides the current thread's CurrentUICulture property for all
    '''  resource lookups using this strongly typed resource class.
    '''</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
        Get
            Return resourceCulture
        End Get
        Set(ByVal value As Global.System.Globalization.CultureInfo)
            resourceCulture = value
        End Set
    End Property

    Friend Shared ReadOnly Property _100() As String
        Get
            Return ResourceManager.GetString("_100", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _101() As String
        Get
            Return ResourceManager.GetString("_101", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _102() As String
        Get
            Return ResourceManager.GetString("_102", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _103() As String
        Get
            Return ResourceManager.GetString("_103", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _104() As String
        Get
            Return ResourceManager.GetString("_104", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _105() As String
        Get
            Return ResourceManager.GetString("_105", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _106() As String
        Get
            Return ResourceManager.GetString("_106", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _107() As String
        Get
            Return ResourceManager.GetString("_107", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _108() As String
        Get
            Return ResourceManager.GetString("_108", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _109() As String
        Get
            Return ResourceManager.GetString("_109", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _110() As String
        Get
            Return ResourceManager.GetString("_110", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _111() As String
        Get
            Return ResourceManager.GetString("_111", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _112() As String
        Get
            Return ResourceManager.GetString("_112", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _113() As String
        Get
            Return ResourceManager.GetString("_113", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _114() As String
        Get
            Return ResourceManager.GetString("_114", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _115() As String
        Get
            Return ResourceManager.GetString("_115", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _116() As String
        Get
            Return ResourceManager.GetString("_116", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _117() As String
        Get
            Return ResourceManager.GetString("_117", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _118() As String
        Get
            Return ResourceManager.GetString("_118", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _119() As String
        Get
            Return ResourceManager.GetString("_119", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _120() As String
        Get
            Return ResourceManager.GetString("_120", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _121() As String
        Get
            Return ResourceManager.GetString("_121", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _122() As String
        Get
            Return ResourceManager.GetString("_122", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _123() As String
        Get
            Return ResourceManager.GetString("_123", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _124() As String
        Get
            Return ResourceManager.GetString("_124", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _125() As String
        Get
            Return ResourceManager.GetString("_125", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _126() As String
        Get
            Return ResourceManager.GetString("_126", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _127() As String
        Get
            Return ResourceManager.GetString("_127", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _128() As String
        Get
            Return ResourceManager.GetString("_128", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _129() As String
        Get
            Return ResourceManager.GetString("_129", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _130() As String
        Get
            Return ResourceManager.GetString("_130", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _131() As String
        Get
            Return ResourceManager.GetString("_131", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _132() As String
        Get
            Return ResourceManager.GetString("_132", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _133() As String
        Get
            Return ResourceManager.GetString("_133", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _134() As String
        Get
            Return ResourceManager.GetString("_134", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _135() As String
        Get
            Return ResourceManager.GetString("_135", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _136() As String
        Get
            Return ResourceManager.GetString("_136", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _137() As String
        Get
            Return ResourceManager.GetString("_137", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _138() As String
        Get
            Return ResourceManager.GetString("_138", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _139() As String
        Get
            Return ResourceManager.GetString("_139", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _140() As String
        Get
            Return ResourceManager.GetString("_140", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _141() As String
        Get
            Return ResourceManager.GetString("_141", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _142() As String
        Get
            Return ResourceManager.GetString("_142", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _143() As String
        Get
            Return ResourceManager.GetString("_143", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _144() As String
        Get
            Return ResourceManager.GetString("_144", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _145() As String
        Get
            Return ResourceManager.GetString("_145", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _146() As String
        Get
            Return ResourceManager.GetString("_146", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _147() As String
        Get
            Return ResourceManager.GetString("_147", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _148() As String
        Get
            Return ResourceManager.GetString("_148", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _149() As String
        Get
            Return ResourceManager.GetString("_149", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _150() As String
        Get
            Return ResourceManager.GetString("_150", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _151() As String
        Get
            Return ResourceManager.GetString("_151", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _152() As String
        Get
            Return ResourceManager.GetString("_152", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _153() As String
        Get
            Return ResourceManager.GetString("_153", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _154() As String
        Get
            Return ResourceManager.GetString("_154", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _155() As String
        Get
            Return ResourceManager.GetString("_155", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _156() As String
        Get
            Return ResourceManager.GetString("_156", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _157() As String
        Get
            Return ResourceManager.GetString("_157", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _158() As String
        Get
            Return ResourceManager.GetString("_158", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _159() As String
        Get
            Return ResourceManager.GetString("_159", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _160() As String
        Get
            Return ResourceManager.GetString("_160", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _161() As String
        Get
            Return ResourceManager.GetString("_161", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _162() As String
        Get
            Return ResourceManager.GetString("_162", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _163() As String
        Get
            Return ResourceManager.GetString("_163", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _2() As String
        Get
            Return ResourceManager.GetString("_2", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _25() As String
        Get
            Return ResourceManager.GetString("_25", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _50() As String
        Get
            Return ResourceManager.GetString("_50", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _51() As String
        Get
            Return ResourceManager.GetString("_51", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _52() As String
        Get
            Return ResourceManager.GetString("_52", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _53() As String
        Get
            Return ResourceManager.GetString("_53", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _54() As String
        Get
            Return ResourceManager.GetString("_54", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _55() As String
        Get
            Return ResourceManager.GetString("_55", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _56() As String
        Get
            Return ResourceManager.GetString("_56", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _57() As String
        Get
            Return ResourceManager.GetString("_57", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _58() As String
        Get
            Return ResourceManager.GetString("_58", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _59() As String
        Get
            Return ResourceManager.GetString("_59", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _60() As String
        Get
            Return ResourceManager.GetString("_60", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _61() As String
        Get
            Return ResourceManager.GetString("_61", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _62() As String
        Get
            Return ResourceManager.GetString("_62", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _63() As String
        Get
            Return ResourceManager.GetString("_63", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _64() As String
        Get
            Return ResourceManager.GetString("_64", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _65() As String
        Get
            Return ResourceManager.GetString("_65", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _66() As String
        Get
            Return ResourceManager.GetString("_66", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _67() As String
        Get
            Return ResourceManager.GetString("_67", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _68() As String
        Get
            Return ResourceManager.GetString("_68", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _69() As String
        Get
            Return ResourceManager.GetString("_69", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _70() As String
        Get
            Return ResourceManager.GetString("_70", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _71() As String
        Get
            Return ResourceManager.GetString("_71", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _72() As String
        Get
            Return ResourceManager.GetString("_72", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _73() As String
        Get
            Return ResourceManager.GetString("_73", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _74() As String
        Get
            Return ResourceManager.GetString("_74", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _75() As String
        Get
            Return ResourceManager.GetString("_75", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _76() As String
        Get
            Return ResourceManager.GetString("_76", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _77() As String
        Get
            Return ResourceManager.GetString("_77", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _78() As String
        Get
            Return ResourceManager.GetString("_78", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _79() As String
        Get
            Return ResourceManager.GetString("_79", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _80() As String
        Get
            Return ResourceManager.GetString("_80", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _81() As String
        Get
            Return ResourceManager.GetString("_81", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _82() As String
        Get
            Return ResourceManager.GetString("_82", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _83() As String
        Get
            Return ResourceManager.GetString("_83", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _84() As String
        Get
            Return ResourceManager.GetString("_84", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _85() As String
        Get
            Return ResourceManager.GetString("_85", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _86() As String
        Get
            Return ResourceManager.GetString("_86", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _87() As String
        Get
            Return ResourceManager.GetString("_87", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _88() As String
        Get
            Return ResourceManager.GetString("_88", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _89() As String
        Get
            Return ResourceManager.GetString("_89", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _90() As String
        Get
            Return ResourceManager.GetString("_90", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _91() As String
        Get
            Return ResourceManager.GetString("_91", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _92() As String
        Get
            Return ResourceManager.GetString("_92", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _93() As String
        Get
            Return ResourceManager.GetString("_93", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _94() As String
        Get
            Return ResourceManager.GetString("_94", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _95() As String
        Get
            Return ResourceManager.GetString("_95", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _96() As String
        Get
            Return ResourceManager.GetString("_96", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _97() As String
        Get
            Return ResourceManager.GetString("_97", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _98() As String
        Get
            Return ResourceManager.GetString("_98", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property _99() As String
        Get
            Return ResourceManager.GetString("_99", resourceCulture)
        End Get
    End Property
End Class
