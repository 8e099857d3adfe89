
'''<summary>
'''  A strongly-typed resource class, for looking up localized strings, etc.
'''</summary>
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"),  _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
Friend Class General_AppMessage
    
    Private Shared resourceMan As Global.System.Resources.ResourceManager
    
    Private Shared resourceCulture As Global.System.Globalization.CultureInfo
    
    <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>  _
    Friend Sub New()
        MyBase.New
    End Sub
    
    '''<summary>
    '''  Returns the cached ResourceManager instance used by this class.
    '''</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
        Get
            If Object.ReferenceEquals(resourceMan, Nothing) Then
                Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("DockingE2.General.AppMessage", GetType(General_AppMessage).Assembly)
                resourceMan = temp
            End If
            Return resourceMan
        End Get
    End Property
    
    '''<summary>
    '''  Overrides the current thread's CurrentUICulture property for all
    '''  resource lookups using this strongly typed resource class.
    '''</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
        Get
            Return resourceCulture
        End Get
        Set
            resourceCulture = value
        End Set
    End Property
    
    Friend Shared ReadOnly Property Certificate01() As String
        Get
            Return ResourceManager.GetString("Certificate01", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Certificate02() As String
        Get
            Return ResourceManager.GetString("Certificate02", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Certificate03() As String
        Get
            Return ResourceManager.GetString("Certificate03", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Certificate04() As String
        Get
            Return ResourceManager.GetString("Certificate04", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Certificate05() As String
        Get
            Return ResourceManager.GetString("Certificate05", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Certificate06() As String
        Get
            Return ResourceManager.GetString("Certificate06", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Certificate07() As String
        Get
            Return ResourceManager.GetString("Certificate07", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Certificate08() As String
        Get
            Return ResourceManager.GetString("Certificate08", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Certificate09() As String
        Get
            Return ResourceManager.GetString("Certificate09", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Certificate10() As String
        Get
            Return ResourceManager.GetString("Certificate10", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Certificate11() As String
        Get
            Return ResourceManager.GetString("Certificate11", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Certificate12() As String
        Get
            Return ResourceManager.GetString("Certificate12", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Certificate13() As String
        Get
            Return ResourceManager.GetString("Certificate13", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Certificate14() As String
        Get
            Return ResourceManager.GetString("Certificate14", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Certificate15() As String
        Get
            Return ResourceManager.GetString("Certificate15", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Certificate16() As String
        Get
            Return ResourceManager.GetString("Certificate16", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Certificate17() As String
        Get
            Return ResourceManager.GetString("Certificate17", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Certificate18() As String
        Get
            Return ResourceManager.GetString("Certificate18", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Certificate19() As String
        Get
            Return ResourceManager.GetString("Certificate19", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Certificate20() As String
        Get
            Return ResourceManager.GetString("Certificate20", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Certificate21() As String
        Get
            Return ResourceManager.GetString("Certificate21", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Certificate22() As String
        Get
            Return ResourceManager.GetString("Certificate22", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Certificate23() As String
        Get
            Return ResourceManager.GetString("Certificate23", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Certificate24() As String
        Get
            Return ResourceManager.GetString("Certificate24", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Certificate25() As String
        Get
            Return ResourceManager.GetString("Certificate25", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Certificate26() As String
        Get
            Return ResourceManager.GetString("Certificate26", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Certificate32() As String
        Get
            Return ResourceManager.GetString("Certificate32", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Certificate33() As String
        Get
            Return ResourceManager.GetString("Certificate33", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Certificate34() As String
        Get
            Return ResourceManager.GetString("Certificate34", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Certificate35() As String
        Get
            Return ResourceManager.GetString("Certificate35", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Certificate36() As String
        Get
            Return ResourceManager.GetString("Certificate36", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Certificate37() As String
        Get
            Return ResourceManager.GetString("Certificate37", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Certificate38() As String
        Get
            Return ResourceManager.GetString("Certificate38", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Certificate39() As String
        Get
            Return ResourceManager.GetString("Certificate39", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Certificate40() As String
        Get
            Return ResourceManager.GetString("Certificate40", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Certificate41() As String
        Get
            Return ResourceManager.GetString("Certificate41", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Certificate42() As String
        Get
            Return ResourceManager.GetString("Certificate42", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Certificate43() As String
        Get
            Return ResourceManager.GetString("Certificate43", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Certificate44() As String
        Get
            Return ResourceManager.GetString("Certificate44", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Certificate45() As String
        Get
            Return ResourceManager.GetString("Certificate45", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeData04_01() As String
        Get
            Return ResourceManager.GetString("ChangeData04_01", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeData04_02() As String
        Get
            Return ResourceManager.GetString("ChangeData04_02", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeData04_03() As String
        Get
            Return ResourceManager.GetString("ChangeData04_03", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeData04_04() As String
        Get
            Return ResourceManager.GetString("ChangeData04_04", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeData04_05() As String
        Get
            Return ResourceManager.GetString("ChangeData04_05", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeData04_06() As String
        Get
            Return ResourceManager.GetString("ChangeData04_06", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeData04_07() As String
        Get
            Return ResourceManager.GetString("ChangeData04_07", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeData04_08() As String
        Get
            Return ResourceManager.GetString("ChangeData04_08", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeData04_09() As String
        Get
            Return ResourceManager.GetString("ChangeData04_09", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeData04_10() As String
        Get
            Return ResourceManager.GetString("ChangeData04_10", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeData04_11() As String
        Get
            Return ResourceManager.GetString("ChangeData04_11", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeData04_12() As String
        Get
            Return ResourceManager.GetString("ChangeData04_12", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeData04_13() As String
        Get
            Return ResourceManager.GetString("ChangeData04_13", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeData04_14() As String
        Get
            Return ResourceManager.GetString("ChangeData04_14", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeData04_15() As String
        Get
            Return ResourceManager.GetString("ChangeData04_15", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeData04_16() As String
        Get
            Return ResourceManager.GetString("ChangeData04_16", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeData04_17() As String
        Get
            Return ResourceManager.GetString("ChangeData04_17", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeData04_18() As String
        Get
            Return ResourceManager.GetString("ChangeData04_18", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeData04_19() As String
        Get
            Return ResourceManager.GetString("ChangeData04_19", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeData04_20() As String
        Get
            Return ResourceManager.GetString("ChangeData04_20", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeData04_21() As String
        Get
            Return ResourceManager.GetString("ChangeData04_21", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeData04_22() As String
        Get
            Return ResourceManager.GetString("ChangeData04_22", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeData04_23() As String
        Get
            Return ResourceManager.GetString("ChangeData04_23", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeData04_24() As String
        Get
            Return ResourceManager.GetString("ChangeData04_24", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeData04_25() As String
        Get
            Return ResourceManager.GetString("ChangeData04_25", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeData04_26() As String
        Get
            Return ResourceManager.GetString("ChangeData04_26", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeData04_27() As String
        Get
            Return ResourceManager.GetString("ChangeData04_27", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeData04_28() As String
        Get
            Return ResourceManager.GetString("ChangeData04_28", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeData04_29() As String
        Get
            Return ResourceManager.GetString("ChangeData04_29", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeData04_30() As String
        Get
            Return ResourceManager.GetString("ChangeData04_30", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeData04_31() As String
        Get
            Return ResourceManager.GetString("ChangeData04_31", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeData04_32() As String
        Get
            Return ResourceManager.GetString("ChangeData04_32", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeData04_33() As String
        Get
            Return ResourceManager.GetString("ChangeData04_33", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeData04_34() As String
        Get
            Return ResourceManager.GetString("ChangeData04_34", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeData04_35() As String
        Get
            Return ResourceManager.GetString("ChangeData04_35", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeData04_36() As String
        Get
            Return ResourceManager.GetString("ChangeData04_36", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeData04_37() As String
        Get
            Return ResourceManager.GetString("ChangeData04_37", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeData04_38() As String
        Get
            Return ResourceManager.GetString("ChangeData04_38", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeData04_39() As String
        Get
            Return ResourceManager.GetString("ChangeData04_39", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeData04_40() As String
        Get
            Return ResourceManager.GetString("ChangeData04_40", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeData04_41() As String
        Get
            Return ResourceManager.GetString("ChangeData04_41", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeData04_42() As String
        Get
            Return ResourceManager.GetString("ChangeData04_42", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeData04_43() As String
        Get
            Return ResourceManager.GetString("ChangeData04_43", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeData04_44() As String
        Get
            Return ResourceManager.GetString("ChangeData04_44", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeData04_45() As String
        Get
            Return ResourceManager.GetString("ChangeData04_45", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeData04_46() As String
        Get
            Return ResourceManager.GetString("ChangeData04_46", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeData04_47() As String
        Get
            Return ResourceManager.GetString("ChangeData04_47", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeData04_48() As String
        Get
            Return ResourceManager.GetString("ChangeData04_48", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeData04_49() As String
        Get
            Return ResourceManager.GetString("ChangeData04_49", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeData04_50() As String
        Get
            Return ResourceManager.GetString("ChangeData04_50", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeData04_51() As String
        Get
            Return ResourceManager.GetString("ChangeData04_51", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeData04_52() As String
        Get
            Return ResourceManager.GetString("ChangeData04_52", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeData04_53() As String
        Get
            Return ResourceManager.GetString("ChangeData04_53", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeData04_54() As String
        Get
            Return ResourceManager.GetString("ChangeData04_54", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeData04_55() As String
        Get
            Return ResourceManager.GetString("ChangeData04_55", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeData04_56() As String
        Get
            Return ResourceManager.GetString("ChangeData04_56", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeData04_57() As String
        Get
            Return ResourceManager.GetString("ChangeData04_57", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeData04_58() As String
        Get
            Return ResourceManager.GetString("ChangeData04_58", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeData04_59() As String
        Get
            Return ResourceManager.GetString("ChangeData04_59", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeData04_60() As String
        Get
            Return ResourceManager.GetString("ChangeData04_60", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeData04_61() As String
        Get
            Return ResourceManager.GetString("ChangeData04_61", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeData04_62() As String
        Get
            Return ResourceManager.GetString("ChangeData04_62", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeData04_63() As String
        Get
            Return ResourceManager.GetString("ChangeData04_63", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeData04_64() As String
        Get
            Return ResourceManager.GetString("ChangeData04_64", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeData04_65() As String
        Get
            Return ResourceManager.GetString("ChangeData04_65", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeData04_66() As String
        Get
            Return ResourceManager.GetString("ChangeData04_66", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeData04_67() As String
        Get
            Return ResourceManager.GetString("ChangeData04_67", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeData04_68() As String
        Get
            Return ResourceManager.GetString("ChangeData04_68", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeData04_69() As String
        Get
            Return ResourceManager.GetString("ChangeData04_69", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeData04_70() As String
        Get
            Return ResourceManager.GetString("ChangeData04_70", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeData04_71() As String
        Get
            Return ResourceManager.GetString("ChangeData04_71", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeData04_72() As String
        Get
            Return ResourceManager.GetString("ChangeData04_72", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeData04_73() As String
        Get
            Return ResourceManager.GetString("ChangeData04_73", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeData04_74() As String
        Get
            Return ResourceManager.GetString("ChangeData04_74", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeData04_75() As String
        Get
            Return ResourceManager.GetString("ChangeData04_75", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeData04_76() As String
        Get
            Return ResourceManager.GetString("ChangeData04_76", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeData04_77() As String
        Get
            Return ResourceManager.GetString("ChangeData04_77", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeData04_78() As String
        Get
            Return ResourceManager.GetString("ChangeData04_78", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeData04_79() As String
        Get
            Return ResourceManager.GetString("ChangeData04_79", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeData04_80() As String
        Get
            Return ResourceManager.GetString("ChangeData04_80", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeData04_81() As String
        Get
            Return ResourceManager.GetString("ChangeData04_81", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeData04_82() As String
        Get
            Return ResourceManager.GetString("ChangeData04_82", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeData04_83() As String
        Get
            Return ResourceManager.GetString("ChangeData04_83", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeData04_84() As String
        Get
            Return ResourceManager.GetString("ChangeData04_84", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeData04_85() As String
        Get
            Return ResourceManager.GetString("ChangeData04_85", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeData04_86() As String
        Get
            Return ResourceManager.GetString("ChangeData04_86", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataForce01() As String
        Get
            Return ResourceManager.GetString("ChangeDataForce01", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataForce02() As String
        Get
            Return ResourceManager.GetString("ChangeDataForce02", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataForce03() As String
        Get
            Return ResourceManager.GetString("ChangeDataForce03", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataForce04() As String
        Get
            Return ResourceManager.GetString("ChangeDataForce04", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataForce05() As String
        Get
            Return ResourceManager.GetString("ChangeDataForce05", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataForce06() As String
        Get
            Return ResourceManager.GetString("ChangeDataForce06", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataForce07() As String
        Get
            Return ResourceManager.GetString("ChangeDataForce07", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataForce08() As String
        Get
            Return ResourceManager.GetString("ChangeDataForce08", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataForce09() As String
        Get
            Return ResourceManager.GetString("ChangeDataForce09", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataForce10() As String
        Get
            Return ResourceManager.GetString("ChangeDataForce10", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataForce10_1() As String
        Get
            Return ResourceManager.GetString("ChangeDataForce10_1", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataForce10_2() As String
        Get
            Return ResourceManager.GetString("ChangeDataForce10_2", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataForce11() As String
        Get
            Return ResourceManager.GetString("ChangeDataForce11", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataForce12() As String
        Get
            Return ResourceManager.GetString("ChangeDataForce12", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataForce13() As String
        Get
            Return ResourceManager.GetString("ChangeDataForce13", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataForce14() As String
        Get
            Return ResourceManager.GetString("ChangeDataForce14", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataForce15() As String
        Get
            Return ResourceManager.GetString("ChangeDataForce15", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataForce16() As String
        Get
            Return ResourceManager.GetString("ChangeDataForce16", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataForce16_1() As String
        Get
            Return ResourceManager.GetString("ChangeDataForce16_1", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataForce17() As String
        Get
            Return ResourceManager.GetString("ChangeDataForce17", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataForce18() As String
        Get
            Return ResourceManager.GetString("ChangeDataForce18", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataForce19() As String
        Get
            Return ResourceManager.GetString("ChangeDataForce19", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataForce20() As String
        Get
            Return ResourceManager.GetString("ChangeDataForce20", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataForce21() As String
        Get
            Return ResourceManager.GetString("ChangeDataForce21", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataForce22() As String
        Get
            Return ResourceManager.GetString("ChangeDataForce22", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataForce23() As String
        Get
            Return ResourceManager.GetString("ChangeDataForce23", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataForce24() As String
        Get
            Return ResourceManager.GetString("ChangeDataForce24", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataForce25() As String
        Get
            Return ResourceManager.GetString("ChangeDataForce25", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataForce26() As String
        Get
            Return ResourceManager.GetString("ChangeDataForce26", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataForce27() As String
        Get
            Return ResourceManager.GetString("ChangeDataForce27", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataForce28() As String
        Get
            Return ResourceManager.GetString("ChangeDataForce28", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataForce29() As String
        Get
            Return ResourceManager.GetString("ChangeDataForce29", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataForce30() As String
        Get
            Return ResourceManager.GetString("ChangeDataForce30", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataForce31() As String
        Get
            Return ResourceManager.GetString("ChangeDataForce31", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataForce32() As String
        Get
            Return ResourceManager.GetString("ChangeDataForce32", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataForce33() As String
        Get
            Return ResourceManager.GetString("ChangeDataForce33", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataForce34() As String
        Get
            Return ResourceManager.GetString("ChangeDataForce34", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataForce35() As String
        Get
            Return ResourceManager.GetString("ChangeDataForce35", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataForce36() As String
        Get
            Return ResourceManager.GetString("ChangeDataForce36", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataForce37() As String
        Get
            Return ResourceManager.GetString("ChangeDataForce37", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataForce38() As String
        Get
            Return ResourceManager.GetString("ChangeDataForce38", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataForce39() As String
        Get
            Return ResourceManager.GetString("ChangeDataForce39", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataForce40() As String
        Get
            Return ResourceManager.GetString("ChangeDataForce40", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataForce41() As String
        Get
            Return ResourceManager.GetString("ChangeDataForce41", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataForce42() As String
        Get
            Return ResourceManager.GetString("ChangeDataForce42", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataForce43() As String
        Get
            Return ResourceManager.GetString("ChangeDataForce43", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataForce44() As String
        Get
            Return ResourceManager.GetString("ChangeDataForce44", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataForce45() As String
        Get
            Return ResourceManager.GetString("ChangeDataForce45", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataForce46() As String
        Get
            Return ResourceManager.GetString("ChangeDataForce46", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataForce47() As String
        Get
            Return ResourceManager.GetString("ChangeDataForce47", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataForce48() As String
        Get
            Return ResourceManager.GetString("ChangeDataForce48", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataForce49() As String
        Get
            Return ResourceManager.GetString("ChangeDataForce49", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataForce50() As String
        Get
            Return ResourceManager.GetString("ChangeDataForce50", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataForce51() As String
        Get
            Return ResourceManager.GetString("ChangeDataForce51", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataForce52() As String
        Get
            Return ResourceManager.GetString("ChangeDataForce52", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataForce53() As String
        Get
            Return ResourceManager.GetString("ChangeDataForce53", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataForce54() As String
        Get
            Return ResourceManager.GetString("ChangeDataForce54", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataForce55() As String
        Get
            Return ResourceManager.GetString("ChangeDataForce55", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataForce56() As String
        Get
            Return ResourceManager.GetString("ChangeDataForce56", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataForce57() As String
        Get
            Return ResourceManager.GetString("ChangeDataForce57", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataForce58() As String
        Get
            Return ResourceManager.GetString("ChangeDataForce58", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataForce59() As String
        Get
            Return ResourceManager.GetString("ChangeDataForce59", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataForce60() As String
        Get
            Return ResourceManager.GetString("ChangeDataForce60", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataForce61() As String
        Get
            Return ResourceManager.GetString("ChangeDataForce61", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataForce62() As String
        Get
            Return ResourceManager.GetString("ChangeDataForce62", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataForce63() As String
        Get
            Return ResourceManager.GetString("ChangeDataForce63", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataForce64() As String
        Get
            Return ResourceManager.GetString("ChangeDataForce64", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataForce65() As String
        Get
            Return ResourceManager.GetString("ChangeDataForce65", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataForce66() As String
        Get
            Return ResourceManager.GetString("ChangeDataForce66", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataForce67() As String
        Get
            Return ResourceManager.GetString("ChangeDataForce67", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataForce68() As String
        Get
            Return ResourceManager.GetString("ChangeDataForce68", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataForce69() As String
        Get
            Return ResourceManager.GetString("ChangeDataForce69", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataForce70() As String
        Get
            Return ResourceManager.GetString("ChangeDataForce70", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataForce71() As String
        Get
            Return ResourceManager.GetString("ChangeDataForce71", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataForce72() As String
        Get
            Return ResourceManager.GetString("ChangeDataForce72", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataForce73() As String
        Get
            Return ResourceManager.GetString("ChangeDataForce73", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataForce74() As String
        Get
            Return ResourceManager.GetString("ChangeDataForce74", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataForce75() As String
        Get
            Return ResourceManager.GetString("ChangeDataForce75", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataForce76() As String
        Get
            Return ResourceManager.GetString("ChangeDataForce76", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataForce77() As String
        Get
            Return ResourceManager.GetString("ChangeDataForce77", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataForce78() As String
        Get
            Return ResourceManager.GetString("ChangeDataForce78", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataForce79() As String
        Get
            Return ResourceManager.GetString("ChangeDataForce79", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataForce80() As String
        Get
            Return ResourceManager.GetString("ChangeDataForce80", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataForce81() As String
        Get
            Return ResourceManager.GetString("ChangeDataForce81", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataForce82() As String
        Get
            Return ResourceManager.GetString("ChangeDataForce82", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataForce83() As String
        Get
            Return ResourceManager.GetString("ChangeDataForce83", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataForce84() As String
        Get
            Return ResourceManager.GetString("ChangeDataForce84", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataForce85() As String
        Get
            Return ResourceManager.GetString("ChangeDataForce85", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataForce86() As String
        Get
            Return ResourceManager.GetString("ChangeDataForce86", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataForce86_1() As String
        Get
            Return ResourceManager.GetString("ChangeDataForce86_1", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataForce87() As String
        Get
            Return ResourceManager.GetString("ChangeDataForce87", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataForce88() As String
        Get
            Return ResourceManager.GetString("ChangeDataForce88", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataForce89() As String
        Get
            Return ResourceManager.GetString("ChangeDataForce89", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataGW3_01() As String
        Get
            Return ResourceManager.GetString("ChangeDataGW3_01", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataGW3_02() As String
        Get
            Return ResourceManager.GetString("ChangeDataGW3_02", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataGW3_03() As String
        Get
            Return ResourceManager.GetString("ChangeDataGW3_03", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataGW3_04() As String
        Get
            Return ResourceManager.GetString("ChangeDataGW3_04", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataGW3_05() As String
        Get
            Return ResourceManager.GetString("ChangeDataGW3_05", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataGW3_06() As String
        Get
            Return ResourceManager.GetString("ChangeDataGW3_06", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataGW3_07() As String
        Get
            Return ResourceManager.GetString("ChangeDataGW3_07", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataGW3_08() As String
        Get
            Return ResourceManager.GetString("ChangeDataGW3_08", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataGW3_09() As String
        Get
            Return ResourceManager.GetString("ChangeDataGW3_09", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataGW3_10() As String
        Get
            Return ResourceManager.GetString("ChangeDataGW3_10", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataGW3_11() As String
        Get
            Return ResourceManager.GetString("ChangeDataGW3_11", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataGW3_12() As String
        Get
            Return ResourceManager.GetString("ChangeDataGW3_12", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataGW3_13() As String
        Get
            Return ResourceManager.GetString("ChangeDataGW3_13", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataGW3_14() As String
        Get
            Return ResourceManager.GetString("ChangeDataGW3_14", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataGW3_15() As String
        Get
            Return ResourceManager.GetString("ChangeDataGW3_15", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataGW3_16() As String
        Get
            Return ResourceManager.GetString("ChangeDataGW3_16", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataGW3_17() As String
        Get
            Return ResourceManager.GetString("ChangeDataGW3_17", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataGW3_18() As String
        Get
            Return ResourceManager.GetString("ChangeDataGW3_18", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataGW3_19() As String
        Get
            Return ResourceManager.GetString("ChangeDataGW3_19", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataGW3_20() As String
        Get
            Return ResourceManager.GetString("ChangeDataGW3_20", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataGW3_21() As String
        Get
            Return ResourceManager.GetString("ChangeDataGW3_21", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataGW3_22() As String
        Get
            Return ResourceManager.GetString("ChangeDataGW3_22", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataGW3_23() As String
        Get
            Return ResourceManager.GetString("ChangeDataGW3_23", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataGW3_24() As String
        Get
            Return ResourceManager.GetString("ChangeDataGW3_24", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataGW3_25() As String
        Get
            Return ResourceManager.GetString("ChangeDataGW3_25", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataGW3_26() As String
        Get
            Return ResourceManager.GetString("ChangeDataGW3_26", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataGW3_27() As String
        Get
            Return ResourceManager.GetString("ChangeDataGW3_27", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataGW3_28() As String
        Get
            Return ResourceManager.GetString("ChangeDataGW3_28", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataGW3_29() As String
        Get
            Return ResourceManager.GetString("ChangeDataGW3_29", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataGW3_30() As String
        Get
            Return ResourceManager.GetString("ChangeDataGW3_30", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataGW3_31() As String
        Get
            Return ResourceManager.GetString("ChangeDataGW3_31", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataGW3_32() As String
        Get
            Return ResourceManager.GetString("ChangeDataGW3_32", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataGW3_33() As String
        Get
            Return ResourceManager.GetString("ChangeDataGW3_33", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataGW3_34() As String
        Get
            Return ResourceManager.GetString("ChangeDataGW3_34", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataGW3_35() As String
        Get
            Return ResourceManager.GetString("ChangeDataGW3_35", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataGW3_36() As String
        Get
            Return ResourceManager.GetString("ChangeDataGW3_36", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataGW3_37() As String
        Get
            Return ResourceManager.GetString("ChangeDataGW3_37", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataGW3_38() As String
        Get
            Return ResourceManager.GetString("ChangeDataGW3_38", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataGW3_39() As String
        Get
            Return ResourceManager.GetString("ChangeDataGW3_39", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataGW3_40() As String
        Get
            Return ResourceManager.GetString("ChangeDataGW3_40", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataGW3_41() As String
        Get
            Return ResourceManager.GetString("ChangeDataGW3_41", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataGW3_42() As String
        Get
            Return ResourceManager.GetString("ChangeDataGW3_42", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataGW3_43() As String
        Get
            Return ResourceManager.GetString("ChangeDataGW3_43", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataGW3_44() As String
        Get
            Return ResourceManager.GetString("ChangeDataGW3_44", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataGW3_45() As String
        Get
            Return ResourceManager.GetString("ChangeDataGW3_45", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataGW3_46() As String
        Get
            Return ResourceManager.GetString("ChangeDataGW3_46", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataGW3_47() As String
        Get
            Return ResourceManager.GetString("ChangeDataGW3_47", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataGW3_48() As String
        Get
            Return ResourceManager.GetString("ChangeDataGW3_48", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataGW3_48_1() As String
        Get
            Return ResourceManager.GetString("ChangeDataGW3_48_1", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataGW3_48_2() As String
        Get
            Return ResourceManager.GetString("ChangeDataGW3_48_2", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataGW3_48_3() As String
        Get
            Return ResourceManager.GetString("ChangeDataGW3_48_3", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataGW3_49() As String
        Get
            Return ResourceManager.GetString("ChangeDataGW3_49", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataGW3_49_1() As String
        Get
            Return ResourceManager.GetString("ChangeDataGW3_49_1", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataGW3_49_2() As String
        Get
            Return ResourceManager.GetString("ChangeDataGW3_49_2", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataGW3_50() As String
        Get
            Return ResourceManager.GetString("ChangeDataGW3_50", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataGW3_51() As String
        Get
            Return ResourceManager.GetString("ChangeDataGW3_51", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataGW3_52() As String
        Get
            Return ResourceManager.GetString("ChangeDataGW3_52", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataGW3_52_1() As String
        Get
            Return ResourceManager.GetString("ChangeDataGW3_52_1", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataGW3_52_2() As String
        Get
            Return ResourceManager.GetString("ChangeDataGW3_52_2", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataGW3_52_3() As String
        Get
            Return ResourceManager.GetString("ChangeDataGW3_52_3", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataGW3_53() As String
        Get
            Return ResourceManager.GetString("ChangeDataGW3_53", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataGW3_54() As String
        Get
            Return ResourceManager.GetString("ChangeDataGW3_54", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataGW3_55() As String
        Get
            Return ResourceManager.GetString("ChangeDataGW3_55", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataGW3_56() As String
        Get
            Return ResourceManager.GetString("ChangeDataGW3_56", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataGW3_57() As String
        Get
            Return ResourceManager.GetString("ChangeDataGW3_57", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataGW3_58() As String
        Get
            Return ResourceManager.GetString("ChangeDataGW3_58", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataGW3_59() As String
        Get
            Return ResourceManager.GetString("ChangeDataGW3_59", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataGW3_60() As String
        Get
            Return ResourceManager.GetString("ChangeDataGW3_60", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataGW3_61() As String
        Get
            Return ResourceManager.GetString("ChangeDataGW3_61", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataGW3_62() As String
        Get
            Return ResourceManager.GetString("ChangeDataGW3_62", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataGW3_63() As String
        Get
            Return ResourceManager.GetString("ChangeDataGW3_63", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataGW3_64() As String
        Get
            Return ResourceManager.GetString("ChangeDataGW3_64", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataGW3_65() As String
        Get
            Return ResourceManager.GetString("ChangeDataGW3_65", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataGW3_66() As String
        Get
            Return ResourceManager.GetString("ChangeDataGW3_66", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataGW3_67() As String
        Get
            Return ResourceManager.GetString("ChangeDataGW3_67", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataGW3_68() As String
        Get
            Return ResourceManager.GetString("ChangeDataGW3_68", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataGW3_69() As String
        Get
            Return ResourceManager.GetString("ChangeDataGW3_69", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataGW3_70() As String
        Get
            Return ResourceManager.GetString("ChangeDataGW3_70", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataGW3_71() As String
        Get
            Return ResourceManager.GetString("ChangeDataGW3_71", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataGW3_72() As String
        Get
            Return ResourceManager.GetString("ChangeDataGW3_72", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataGW3_73() As String
        Get
            Return ResourceManager.GetString("ChangeDataGW3_73", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataGW3_74() As String
        Get
            Return ResourceManager.GetString("ChangeDataGW3_74", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataGW3_75() As String
        Get
            Return ResourceManager.GetString("ChangeDataGW3_75", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataGW3_76() As String
        Get
            Return ResourceManager.GetString("ChangeDataGW3_76", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataGW3_77() As String
        Get
            Return ResourceManager.GetString("ChangeDataGW3_77", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ChangeDataGW3_78() As String
        Get
            Return ResourceManager.GetString("ChangeDataGW3_78", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Factory01() As String
        Get
            Return ResourceManager.GetString("Factory01", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Factory01cmb() As String
        Get
            Return ResourceManager.GetString("Factory01cmb", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Factory02() As String
        Get
            Return ResourceManager.GetString("Factory02", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Factory02cmb() As String
        Get
            Return ResourceManager.GetString("Factory02cmb", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Factory03() As String
        Get
            Return ResourceManager.GetString("Factory03", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Factory03cmb() As String
        Get
            Return ResourceManager.GetString("Factory03cmb", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Factory04() As String
        Get
            Return ResourceManager.GetString("Factory04", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Factory04cmb() As String
        Get
            Return ResourceManager.GetString("Factory04cmb", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Factory05() As String
        Get
            Return ResourceManager.GetString("Factory05", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Factory05cmb() As String
        Get
            Return ResourceManager.GetString("Factory05cmb", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Factory06() As String
        Get
            Return ResourceManager.GetString("Factory06", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Factory06cmb() As String
        Get
            Return ResourceManager.GetString("Factory06cmb", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Factory07() As String
        Get
            Return ResourceManager.GetString("Factory07", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Factory07cmb() As String
        Get
            Return ResourceManager.GetString("Factory07cmb", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Factory08() As String
        Get
            Return ResourceManager.GetString("Factory08", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Factory08cmb() As String
        Get
            Return ResourceManager.GetString("Factory08cmb", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Factory09() As String
        Get
            Return ResourceManager.GetString("Factory09", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Factory09cmb() As String
        Get
            Return ResourceManager.GetString("Factory09cmb", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Factory10() As String
        Get
            Return ResourceManager.GetString("Factory10", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Factory10cmb() As String
        Get
            Return ResourceManager.GetString("Factory10cmb", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Factory11() As String
        Get
            Return ResourceManager.GetString("Factory11", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Factory11cmb() As String
        Get
            Return ResourceManager.GetString("Factory11cmb", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property foundMsg() As String
        Get
            Return ResourceManager.GetString("foundMsg", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property General_AppMessage_pt_BR() As String
        Get
            Return ResourceManager.GetString("General_AppMessage_pt_BR", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message000() As String
        Get
            Return ResourceManager.GetString("Message000", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message001() As String
        Get
            Return ResourceManager.GetString("Message001", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message002() As String
        Get
            Return ResourceManager.GetString("Message002", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message003() As String
        Get
            Return ResourceManager.GetString("Message003", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message004() As String
        Get
            Return ResourceManager.GetString("Message004", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message005() As String
        Get
            Return ResourceManager.GetString("Message005", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message006() As String
        Get
            Return ResourceManager.GetString("Message006", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message007() As String
        Get
            Return ResourceManager.GetString("Message007", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message008() As String
        Get
            Return ResourceManager.GetString("Message008", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message009() As String
        Get
            Return ResourceManager.GetString("Message009", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message010() As String
        Get
            Return ResourceManager.GetString("Message010", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message011() As String
        Get
            Return ResourceManager.GetString("Message011", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message012() As String
        Get
            Return ResourceManager.GetString("Message012", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message013() As String
        Get
            Return ResourceManager.GetString("Message013", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message014() As String
        Get
            Return ResourceManager.GetString("Message014", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message015() As String
        Get
            Return ResourceManager.GetString("Message015", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message016() As String
        Get
            Return ResourceManager.GetString("Message016", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message017() As String
        Get
            Return ResourceManager.GetString("Message017", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message018() As String
        Get
            Return ResourceManager.GetString("Message018", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message019() As String
        Get
            Return ResourceManager.GetString("Message019", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message020() As String
        Get
            Return ResourceManager.GetString("Message020", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message021() As String
        Get
            Return ResourceManager.GetString("Message021", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message022() As String
        Get
            Return ResourceManager.GetString("Message022", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message023() As String
        Get
            Return ResourceManager.GetString("Message023", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message024() As String
        Get
            Return ResourceManager.GetString("Message024", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message025() As String
        Get
            Return ResourceManager.GetString("Message025", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message026() As String
        Get
            Return ResourceManager.GetString("Message026", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message027() As String
        Get
            Return ResourceManager.GetString("Message027", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message028() As String
        Get
            Return ResourceManager.GetString("Message028", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message029() As String
        Get
            Return ResourceManager.GetString("Message029", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message030() As String
        Get
            Return ResourceManager.GetString("Message030", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message031() As String
        Get
            Return ResourceManager.GetString("Message031", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message032() As String
        Get
            Return ResourceManager.GetString("Message032", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message033() As String
        Get
            Return ResourceManager.GetString("Message033", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message034() As String
        Get
            Return ResourceManager.GetString("Message034", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message035() As String
        Get
            Return ResourceManager.GetString("Message035", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message036() As String
        Get
            Return ResourceManager.GetString("Message036", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message037() As String
        Get
            Return ResourceManager.GetString("Message037", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message038() As String
        Get
            Return ResourceManager.GetString("Message038", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message039() As String
        Get
            Return ResourceManager.GetString("Message039", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message040() As String
        Get
            Return ResourceManager.GetString("Message040", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message041() As String
        Get
            Return ResourceManager.GetString("Message041", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message042() As String
        Get
            Return ResourceManager.GetString("Message042", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message043() As String
        Get
            Return ResourceManager.GetString("Message043", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message044() As String
        Get
            Return ResourceManager.GetString("Message044", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message045() As String
        Get
            Return ResourceManager.GetString("Message045", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message046() As String
        Get
            Return ResourceManager.GetString("Message046", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message047() As String
        Get
            Return ResourceManager.GetString("Message047", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message048() As String
        Get
            Return ResourceManager.GetString("Message048", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message049() As String
        Get
            Return ResourceManager.GetString("Message049", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message050() As String
        Get
            Return ResourceManager.GetString("Message050", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message051() As String
        Get
            Return ResourceManager.GetString("Message051", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message052() As String
        Get
            Return ResourceManager.GetString("Message052", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message053() As String
        Get
            Return ResourceManager.GetString("Message053", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message054() As String
        Get
            Return ResourceManager.GetString("Message054", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message055() As String
        Get
            Return ResourceManager.GetString("Message055", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message056() As String
        Get
            Return ResourceManager.GetString("Message056", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message057() As String
        Get
            Return ResourceManager.GetString("Message057", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message058() As String
        Get
            Return ResourceManager.GetString("Message058", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message059() As String
        Get
            Return ResourceManager.GetString("Message059", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message060() As String
        Get
            Return ResourceManager.GetString("Message060", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message061() As String
        Get
            Return ResourceManager.GetString("Message061", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message062() As String
        Get
            Return ResourceManager.GetString("Message062", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message063() As String
        Get
            Return ResourceManager.GetString("Message063", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message064() As String
        Get
            Return ResourceManager.GetString("Message064", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message065() As String
        Get
            Return ResourceManager.GetString("Message065", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message066() As String
        Get
            Return ResourceManager.GetString("Message066", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message067() As String
        Get
            Return ResourceManager.GetString("Message067", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message068() As String
        Get
            Return ResourceManager.GetString("Message068", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message069() As String
        Get
            Return ResourceManager.GetString("Message069", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message070() As String
        Get
            Return ResourceManager.GetString("Message070", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message071() As String
        Get
            Return ResourceManager.GetString("Message071", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message072() As String
        Get
            Return ResourceManager.GetString("Message072", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message073() As String
        Get
            Return ResourceManager.GetString("Message073", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message074() As String
        Get
            Return ResourceManager.GetString("Message074", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message075() As String
        Get
            Return ResourceManager.GetString("Message075", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message076() As String
        Get
            Return ResourceManager.GetString("Message076", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message077() As String
        Get
            Return ResourceManager.GetString("Message077", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message078() As String
        Get
            Return ResourceManager.GetString("Message078", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message079() As String
        Get
            Return ResourceManager.GetString("Message079", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message080() As String
        Get
            Return ResourceManager.GetString("Message080", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message081() As String
        Get
            Return ResourceManager.GetString("Message081", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message082() As String
        Get
            Return ResourceManager.GetString("Message082", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message083() As String
        Get
            Return ResourceManager.GetString("Message083", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message084() As String
        Get
            Return ResourceManager.GetString("Message084", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message085() As String
        Get
            Return ResourceManager.GetString("Message085", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message086() As String
        Get
            Return ResourceManager.GetString("Message086", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message087() As String
        Get
            Return ResourceManager.GetString("Message087", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message088() As String
        Get
            Return ResourceManager.GetString("Message088", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message089() As String
        Get
            Return ResourceManager.GetString("Message089", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message090() As String
        Get
            Return ResourceManager.GetString("Message090", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message091() As String
        Get
            Return ResourceManager.GetString("Message091", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message092() As String
        Get
            Return ResourceManager.GetString("Message092", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message093() As String
        Get
            Return ResourceManager.GetString("Message093", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message094() As String
        Get
            Return ResourceManager.GetString("Message094", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message095() As String
        Get
            Return ResourceManager.GetString("Message095", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message096() As String
        Get
            Return ResourceManager.GetString("Message096", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message097() As String
        Get
            Return ResourceManager.GetString("Message097", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message098() As String
        Get
            Return ResourceManager.GetString("Message098", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message099() As String
        Get
            Return ResourceManager.GetString("Message099", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message100() As String
        Get
            Return ResourceManager.GetString("Message100", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message101() As String
        Get
            Return ResourceManager.GetString("Message101", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message102() As String
        Get
            Return ResourceManager.GetString("Message102", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message103() As String
        Get
            Return ResourceManager.GetString("Message103", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message104() As String
        Get
            Return ResourceManager.GetString("Message104", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message105() As String
        Get
            Return ResourceManager.GetString("Message105", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message106() As String
        Get
            Return ResourceManager.GetString("Message106", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message107() As String
        Get
            Return ResourceManager.GetString("Message107", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message108() As String
        Get
            Return ResourceManager.GetString("Message108", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message109() As String
        Get
            Return ResourceManager.GetString("Message109", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message110() As String
        Get
            Return ResourceManager.GetString("Message110", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message111() As String
        Get
            Return ResourceManager.GetString("Message111", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message112() As String
        Get
            Return ResourceManager.GetString("Message112", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message113() As String
        Get
            Return ResourceManager.GetString("Message113", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message114() As String
        Get
            Return ResourceManager.GetString("Message114", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message115() As String
        Get
            Return ResourceManager.GetString("Message115", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message116() As String
        Get
            Return ResourceManager.GetString("Message116", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message117() As String
        Get
            Return ResourceManager.GetString("Message117", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message118() As String
        Get
            Return ResourceManager.GetString("Message118", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message119() As String
        Get
            Return ResourceManager.GetString("Message119", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message120() As String
        Get
            Return ResourceManager.GetString("Message120", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message121() As String
        Get
            Return ResourceManager.GetString("Message121", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message501() As String
        Get
            Return ResourceManager.GetString("Message501", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message502() As String
        Get
            Return ResourceManager.GetString("Message502", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message503() As String
        Get
            Return ResourceManager.GetString("Message503", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message504() As String
        Get
            Return ResourceManager.GetString("Message504", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message505() As String
        Get
            Return ResourceManager.GetString("Message505", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message506() As String
        Get
            Return ResourceManager.GetString("Message506", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message507() As String
        Get
            Return ResourceManager.GetString("Message507", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message511() As String
        Get
            Return ResourceManager.GetString("Message511", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message521() As String
        Get
            Return ResourceManager.GetString("Message521", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message522() As String
        Get
            Return ResourceManager.GetString("Message522", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message523() As String
        Get
            Return ResourceManager.GetString("Message523", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message524() As String
        Get
            Return ResourceManager.GetString("Message524", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message531() As String
        Get
            Return ResourceManager.GetString("Message531", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message532() As String
        Get
            Return ResourceManager.GetString("Message532", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message533() As String
        Get
            Return ResourceManager.GetString("Message533", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message534() As String
        Get
            Return ResourceManager.GetString("Message534", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message535() As String
        Get
            Return ResourceManager.GetString("Message535", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message536() As String
        Get
            Return ResourceManager.GetString("Message536", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message537() As String
        Get
            Return ResourceManager.GetString("Message537", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message538() As String
        Get
            Return ResourceManager.GetString("Message538", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message539() As String
        Get
            Return ResourceManager.GetString("Message539", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message540() As String
        Get
            Return ResourceManager.GetString("Message540", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message541() As String
        Get
            Return ResourceManager.GetString("Message541", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message542() As String
        Get
            Return ResourceManager.GetString("Message542", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message543() As String
        Get
            Return ResourceManager.GetString("Message543", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message544() As String
        Get
            Return ResourceManager.GetString("Message544", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message545() As String
        Get
            Return ResourceManager.GetString("Message545", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message546() As String
        Get
            Return ResourceManager.GetString("Message546", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message547() As String
        Get
            Return ResourceManager.GetString("Message547", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message548() As String
        Get
            Return ResourceManager.GetString("Message548", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message549() As String
        Get
            Return ResourceManager.GetString("Message549", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message550() As String
        Get
            Return ResourceManager.GetString("Message550", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message551() As String
        Get
            Return ResourceManager.GetString("Message551", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message552() As String
        Get
            Return ResourceManager.GetString("Message552", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message553() As String
        Get
            Return ResourceManager.GetString("Message553", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message554() As String
        Get
            Return ResourceManager.GetString("Message554", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message555() As String
        Get
            Return ResourceManager.GetString("Message555", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message556() As String
        Get
            Return ResourceManager.GetString("Message556", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message557() As String
        Get
            Return ResourceManager.GetString("Message557", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message558() As String
        Get
            Return ResourceManager.GetString("Message558", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message559() As String
        Get
            Return ResourceManager.GetString("Message559", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message560() As String
        Get
            Return ResourceManager.GetString("Message560", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message561() As String
        Get
            Return ResourceManager.GetString("Message561", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message562() As String
        Get
            Return ResourceManager.GetString("Message562", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message563() As String
        Get
            Return ResourceManager.GetString("Message563", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message564() As String
        Get
            Return ResourceManager.GetString("Message564", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message565() As String
        Get
            Return ResourceManager.GetString("Message565", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message566() As String
        Get
            Return ResourceManager.GetString("Message566", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message567() As String
        Get
            Return ResourceManager.GetString("Message567", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message568() As String
        Get
            Return ResourceManager.GetString("Message568", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message569() As String
        Get
            Return ResourceManager.GetString("Message569", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message570() As String
        Get
            Return ResourceManager.GetString("Message570", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message571() As String
        Get
            Return ResourceManager.GetString("Message571", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message572() As String
        Get
            Return ResourceManager.GetString("Message572", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message573() As String
        Get
            Return ResourceManager.GetString("Message573", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message574() As String
        Get
            Return ResourceManager.GetString("Message574", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message575() As String
        Get
            Return ResourceManager.GetString("Message575", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message576() As String
        Get
            Return ResourceManager.GetString("Message576", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message577() As String
        Get
            Return ResourceManager.GetString("Message577", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message578() As String
        Get
            Return ResourceManager.GetString("Message578", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message579() As String
        Get
            Return ResourceManager.GetString("Message579", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message580() As String
        Get
            Return ResourceManager.GetString("Message580", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message581() As String
        Get
            Return ResourceManager.GetString("Message581", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message582() As String
        Get
            Return ResourceManager.GetString("Message582", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message583() As String
        Get
            Return ResourceManager.GetString("Message583", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message584() As String
        Get
            Return ResourceManager.GetString("Message584", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message585() As String
        Get
            Return ResourceManager.GetString("Message585", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message586() As String
        Get
            Return ResourceManager.GetString("Message586", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message587() As String
        Get
            Return ResourceManager.GetString("Message587", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message588() As String
        Get
            Return ResourceManager.GetString("Message588", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message589() As String
        Get
            Return ResourceManager.GetString("Message589", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message590() As String
        Get
            Return ResourceManager.GetString("Message590", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message591() As String
        Get
            Return ResourceManager.GetString("Message591", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message592() As String
        Get
            Return ResourceManager.GetString("Message592", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message593() As String
        Get
            Return ResourceManager.GetString("Message593", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message594() As String
        Get
            Return ResourceManager.GetString("Message594", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message595() As String
        Get
            Return ResourceManager.GetString("Message595", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message596() As String
        Get
            Return ResourceManager.GetString("Message596", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message597() As String
        Get
            Return ResourceManager.GetString("Message597", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message598() As String
        Get
            Return ResourceManager.GetString("Message598", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message599() As String
        Get
            Return ResourceManager.GetString("Message599", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message600() As String
        Get
            Return ResourceManager.GetString("Message600", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message601() As String
        Get
            Return ResourceManager.GetString("Message601", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message602() As String
        Get
            Return ResourceManager.GetString("Message602", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message603() As String
        Get
            Return ResourceManager.GetString("Message603", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message604() As String
        Get
            Return ResourceManager.GetString("Message604", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message605() As String
        Get
            Return ResourceManager.GetString("Message605", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message606() As String
        Get
            Return ResourceManager.GetString("Message606", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message607() As String
        Get
            Return ResourceManager.GetString("Message607", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message608() As String
        Get
            Return ResourceManager.GetString("Message608", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message609() As String
        Get
            Return ResourceManager.GetString("Message609", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message610() As String
        Get
            Return ResourceManager.GetString("Message610", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message611() As String
        Get
            Return ResourceManager.GetString("Message611", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message612() As String
        Get
            Return ResourceManager.GetString("Message612", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message613() As String
        Get
            Return ResourceManager.GetString("Message613", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message614() As String
        Get
            Return ResourceManager.GetString("Message614", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message615() As String
        Get
            Return ResourceManager.GetString("Message615", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message616() As String
        Get
            Return ResourceManager.GetString("Message616", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message617() As String
        Get
            Return ResourceManager.GetString("Message617", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message618() As String
        Get
            Return ResourceManager.GetString("Message618", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message619() As String
        Get
            Return ResourceManager.GetString("Message619", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message620() As String
        Get
            Return ResourceManager.GetString("Message620", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message621() As String
        Get
            Return ResourceManager.GetString("Message621", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message622() As String
        Get
            Return ResourceManager.GetString("Message622", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message623() As String
        Get
            Return ResourceManager.GetString("Message623", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message624() As String
        Get
            Return ResourceManager.GetString("Message624", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message625() As String
        Get
            Return ResourceManager.GetString("Message625", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message626() As String
        Get
            Return ResourceManager.GetString("Message626", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message627() As String
        Get
            Return ResourceManager.GetString("Message627", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message628() As String
        Get
            Return ResourceManager.GetString("Message628", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message629() As String
        Get
            Return ResourceManager.GetString("Message629", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message630() As String
        Get
            Return ResourceManager.GetString("Message630", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message631() As String
        Get
            Return ResourceManager.GetString("Message631", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message632() As String
        Get
            Return ResourceManager.GetString("Message632", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message633() As String
        Get
            Return ResourceManager.GetString("Message633", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message634() As String
        Get
            Return ResourceManager.GetString("Message634", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message635() As String
        Get
            Return ResourceManager.GetString("Message635", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message636() As String
        Get
            Return ResourceManager.GetString("Message636", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message637() As String
        Get
            Return ResourceManager.GetString("Message637", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message638() As String
        Get
            Return ResourceManager.GetString("Message638", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message639() As String
        Get
            Return ResourceManager.GetString("Message639", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message640() As String
        Get
            Return ResourceManager.GetString("Message640", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message641() As String
        Get
            Return ResourceManager.GetString("Message641", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message642() As String
        Get
            Return ResourceManager.GetString("Message642", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message643() As String
        Get
            Return ResourceManager.GetString("Message643", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message644() As String
        Get
            Return ResourceManager.GetString("Message644", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message645() As String
        Get
            Return ResourceManager.GetString("Message645", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message646() As String
        Get
            Return ResourceManager.GetString("Message646", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message647() As String
        Get
            Return ResourceManager.GetString("Message647", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message648() As String
        Get
            Return ResourceManager.GetString("Message648", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message649() As String
        Get
            Return ResourceManager.GetString("Message649", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message650() As String
        Get
            Return ResourceManager.GetString("Message650", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message651() As String
        Get
            Return ResourceManager.GetString("Message651", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message652() As String
        Get
            Return ResourceManager.GetString("Message652", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message653() As String
        Get
            Return ResourceManager.GetString("Message653", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message654() As String
        Get
            Return ResourceManager.GetString("Message654", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message655() As String
        Get
            Return ResourceManager.GetString("Message655", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message656() As String
        Get
            Return ResourceManager.GetString("Message656", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message657() As String
        Get
            Return ResourceManager.GetString("Message657", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message658() As String
        Get
            Return ResourceManager.GetString("Message658", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message659() As String
        Get
            Return ResourceManager.GetString("Message659", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message660() As String
        Get
            Return ResourceManager.GetString("Message660", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message661() As String
        Get
            Return ResourceManager.GetString("Message661", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message662() As String
        Get
            Return ResourceManager.GetString("Message662", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message663() As String
        Get
            Return ResourceManager.GetString("Message663", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message664() As String
        Get
            Return ResourceManager.GetString("Message664", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message665() As String
        Get
            Return ResourceManager.GetString("Message665", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message666() As String
        Get
            Return ResourceManager.GetString("Message666", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message667() As String
        Get
            Return ResourceManager.GetString("Message667", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message668() As String
        Get
            Return ResourceManager.GetString("Message668", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message669() As String
        Get
            Return ResourceManager.GetString("Message669", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message670() As String
        Get
            Return ResourceManager.GetString("Message670", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message671() As String
        Get
            Return ResourceManager.GetString("Message671", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message672() As String
        Get
            Return ResourceManager.GetString("Message672", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message673() As String
        Get
            Return ResourceManager.GetString("Message673", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message674() As String
        Get
            Return ResourceManager.GetString("Message674", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message675() As String
        Get
            Return ResourceManager.GetString("Message675", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message676() As String
        Get
            Return ResourceManager.GetString("Message676", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message677() As String
        Get
            Return ResourceManager.GetString("Message677", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message678() As String
        Get
            Return ResourceManager.GetString("Message678", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message679() As String
        Get
            Return ResourceManager.GetString("Message679", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message680() As String
        Get
            Return ResourceManager.GetString("Message680", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message681() As String
        Get
            Return ResourceManager.GetString("Message681", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message682() As String
        Get
            Return ResourceManager.GetString("Message682", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message683() As String
        Get
            Return ResourceManager.GetString("Message683", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message684() As String
        Get
            Return ResourceManager.GetString("Message684", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message685() As String
        Get
            Return ResourceManager.GetString("Message685", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message688() As String
        Get
            Return ResourceManager.GetString("Message688", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message689() As String
        Get
            Return ResourceManager.GetString("Message689", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message690() As String
        Get
            Return ResourceManager.GetString("Message690", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message691() As String
        Get
            Return ResourceManager.GetString("Message691", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message692() As String
        Get
            Return ResourceManager.GetString("Message692", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message693() As String
        Get
            Return ResourceManager.GetString("Message693", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message694() As String
        Get
            Return ResourceManager.GetString("Message694", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message698() As String
        Get
            Return ResourceManager.GetString("Message698", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message699() As String
        Get
            Return ResourceManager.GetString("Message699", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Message701() As String
        Get
            Return ResourceManager.GetString("Message701", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Other01() As String
        Get
            Return ResourceManager.GetString("Other01", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Other01cmb() As String
        Get
            Return ResourceManager.GetString("Other01cmb", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Other02() As String
        Get
            Return ResourceManager.GetString("Other02", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Other02cmb() As String
        Get
            Return ResourceManager.GetString("Other02cmb", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Other03() As String
        Get
            Return ResourceManager.GetString("Other03", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Other03cmb() As String
        Get
            Return ResourceManager.GetString("Other03cmb", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Other04() As String
        Get
            Return ResourceManager.GetString("Other04", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Other04cmb() As String
        Get
            Return ResourceManager.GetString("Other04cmb", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Setup01() As String
        Get
            Return ResourceManager.GetString("Setup01", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Setup01cmb() As String
        Get
            Return ResourceManager.GetString("Setup01cmb", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Setup02() As String
        Get
            Return ResourceManager.GetString("Setup02", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Setup02cmb() As String
        Get
            Return ResourceManager.GetString("Setup02cmb", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Setup03() As String
        Get
            Return ResourceManager.GetString("Setup03", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Setup03cmb() As String
        Get
            Return ResourceManager.GetString("Setup03cmb", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Setup04() As String
        Get
            Return ResourceManager.GetString("Setup04", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Setup04cmb() As String
        Get
            Return ResourceManager.GetString("Setup04cmb", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Setup05() As String
        Get
            Return ResourceManager.GetString("Setup05", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Setup05cmb() As String
        Get
            Return ResourceManager.GetString("Setup05cmb", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Setup06() As String
        Get
            Return ResourceManager.GetString("Setup06", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Setup06cmb() As String
        Get
            Return ResourceManager.GetString("Setup06cmb", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Setup07() As String
        Get
            Return ResourceManager.GetString("Setup07", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Setup07cmb() As String
        Get
            Return ResourceManager.GetString("Setup07cmb", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Setup08() As String
        Get
            Return ResourceManager.GetString("Setup08", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Setup08cmb() As String
        Get
            Return ResourceManager.GetString("Setup08cmb", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Setup09() As String
        Get
            Return ResourceManager.GetString("Setup09", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Setup09cmb() As String
        Get
            Return ResourceManager.GetString("Setup09cmb", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Setup10() As String
        Get
            Return ResourceManager.GetString("Setup10", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Setup10cmb() As String
        Get
            Return ResourceManager.GetString("Setup10cmb", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Setup11() As String
        Get
            Return ResourceManager.GetString("Setup11", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Setup11cmb() As String
        Get
            Return ResourceManager.GetString("Setup11cmb", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Setup12() As String
        Get
            Return ResourceManager.GetString("Setup12", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Setup12cmb() As String
        Get
            Return ResourceManager.GetString("Setup12cmb", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Setup13() As String
        Get
            Return ResourceManager.GetString("Setup13", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Setup13cmb() As String
        Get
            Return ResourceManager.GetString("Setup13cmb", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Setup14() As String
        Get
            Return ResourceManager.GetString("Setup14", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Setup14cmb() As String
        Get
            Return ResourceManager.GetString("Setup14cmb", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Setup15() As String
        Get
            Return ResourceManager.GetString("Setup15", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Setup15cmb() As String
        Get
            Return ResourceManager.GetString("Setup15cmb", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Setup16() As String
        Get
            Return ResourceManager.GetString("Setup16", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Setup16cmb() As String
        Get
            Return ResourceManager.GetString("Setup16cmb", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Setup17() As String
        Get
            Return ResourceManager.GetString("Setup17", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Setup17cmb() As String
        Get
            Return ResourceManager.GetString("Setup17cmb", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Setup18() As String
        Get
            Return ResourceManager.GetString("Setup18", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Setup18cmb() As String
        Get
            Return ResourceManager.GetString("Setup18cmb", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Setup19() As String
        Get
            Return ResourceManager.GetString("Setup19", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Setup19cmb() As String
        Get
            Return ResourceManager.GetString("Setup19cmb", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Setup20() As String
        Get
            Return ResourceManager.GetString("Setup20", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Setup20cmb() As String
        Get
            Return ResourceManager.GetString("Setup20cmb", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Setup21() As String
        Get
            Return ResourceManager.GetString("Setup21", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Setup21cmb() As String
        Get
            Return ResourceManager.GetString("Setup21cmb", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Setup22() As String
        Get
            Return ResourceManager.GetString("Setup22", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Setup22cmb() As String
        Get
            Return ResourceManager.GetString("Setup22cmb", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Setup23() As String
        Get
            Return ResourceManager.GetString("Setup23", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Setup23cmb() As String
        Get
            Return ResourceManager.GetString("Setup23cmb", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Setup24() As String
        Get
            Return ResourceManager.GetString("Setup24", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property Setup24cmb() As String
        Get
            Return ResourceManager.GetString("Setup24cmb", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String001() As String
        Get
            Return ResourceManager.GetString("String001", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String002() As String
        Get
            Return ResourceManager.GetString("String002", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String003() As String
        Get
            Return ResourceManager.GetString("String003", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String004() As String
        Get
            Return ResourceManager.GetString("String004", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String005() As String
        Get
            Return ResourceManager.GetString("String005", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String006() As String
        Get
            Return ResourceManager.GetString("String006", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String007() As String
        Get
            Return ResourceManager.GetString("String007", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String008() As String
        Get
            Return ResourceManager.GetString("String008", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String011() As String
        Get
            Return ResourceManager.GetString("String011", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String012() As String
        Get
            Return ResourceManager.GetString("String012", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String013() As String
        Get
            Return ResourceManager.GetString("String013", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String014() As String
        Get
            Return ResourceManager.GetString("String014", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String021() As String
        Get
            Return ResourceManager.GetString("String021", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String022() As String
        Get
            Return ResourceManager.GetString("String022", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String023() As String
        Get
            Return ResourceManager.GetString("String023", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String024() As String
        Get
            Return ResourceManager.GetString("String024", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String031() As String
        Get
            Return ResourceManager.GetString("String031", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String032() As String
        Get
            Return ResourceManager.GetString("String032", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String033() As String
        Get
            Return ResourceManager.GetString("String033", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String034() As String
        Get
            Return ResourceManager.GetString("String034", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String035() As String
        Get
            Return ResourceManager.GetString("String035", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String041() As String
        Get
            Return ResourceManager.GetString("String041", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String042() As String
        Get
            Return ResourceManager.GetString("String042", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String043() As String
        Get
            Return ResourceManager.GetString("String043", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String044() As String
        Get
            Return ResourceManager.GetString("String044", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String045() As String
        Get
            Return ResourceManager.GetString("String045", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String046() As String
        Get
            Return ResourceManager.GetString("String046", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String047() As String
        Get
            Return ResourceManager.GetString("String047", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String048() As String
        Get
            Return ResourceManager.GetString("String048", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String049() As String
        Get
            Return ResourceManager.GetString("String049", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String050() As String
        Get
            Return ResourceManager.GetString("String050", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String051() As String
        Get
            Return ResourceManager.GetString("String051", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String052() As String
        Get
            Return ResourceManager.GetString("String052", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String061() As String
        Get
            Return ResourceManager.GetString("String061", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String062() As String
        Get
            Return ResourceManager.GetString("String062", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String063() As String
        Get
            Return ResourceManager.GetString("String063", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String064() As String
        Get
            Return ResourceManager.GetString("String064", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String065() As String
        Get
            Return ResourceManager.GetString("String065", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String066() As String
        Get
            Return ResourceManager.GetString("String066", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String067() As String
        Get
            Return ResourceManager.GetString("String067", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String068() As String
        Get
            Return ResourceManager.GetString("String068", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String069() As String
        Get
            Return ResourceManager.GetString("String069", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String070() As String
        Get
            Return ResourceManager.GetString("String070", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String071() As String
        Get
            Return ResourceManager.GetString("String071", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String072() As String
        Get
            Return ResourceManager.GetString("String072", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String073() As String
        Get
            Return ResourceManager.GetString("String073", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String074() As String
        Get
            Return ResourceManager.GetString("String074", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String075() As String
        Get
            Return ResourceManager.GetString("String075", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String076() As String
        Get
            Return ResourceManager.GetString("String076", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String077() As String
        Get
            Return ResourceManager.GetString("String077", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String078() As String
        Get
            Return ResourceManager.GetString("String078", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String079() As String
        Get
            Return ResourceManager.GetString("String079", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String080() As String
        Get
            Return ResourceManager.GetString("String080", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String081() As String
        Get
            Return ResourceManager.GetString("String081", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String082() As String
        Get
            Return ResourceManager.GetString("String082", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String083() As String
        Get
            Return ResourceManager.GetString("String083", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String084() As String
        Get
            Return ResourceManager.GetString("String084", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String085() As String
        Get
            Return ResourceManager.GetString("String085", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String086() As String
        Get
            Return ResourceManager.GetString("String086", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String091() As String
        Get
            Return ResourceManager.GetString("String091", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String092() As String
        Get
            Return ResourceManager.GetString("String092", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String093() As String
        Get
            Return ResourceManager.GetString("String093", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String094() As String
        Get
            Return ResourceManager.GetString("String094", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String095() As String
        Get
            Return ResourceManager.GetString("String095", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String096() As String
        Get
            Return ResourceManager.GetString("String096", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String097() As String
        Get
            Return ResourceManager.GetString("String097", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String098() As String
        Get
            Return ResourceManager.GetString("String098", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String099() As String
        Get
            Return ResourceManager.GetString("String099", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String100() As String
        Get
            Return ResourceManager.GetString("String100", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String101() As String
        Get
            Return ResourceManager.GetString("String101", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String102() As String
        Get
            Return ResourceManager.GetString("String102", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String103() As String
        Get
            Return ResourceManager.GetString("String103", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String104() As String
        Get
            Return ResourceManager.GetString("String104", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String105() As String
        Get
            Return ResourceManager.GetString("String105", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String106() As String
        Get
            Return ResourceManager.GetString("String106", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String107() As String
        Get
            Return ResourceManager.GetString("String107", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String108() As String
        Get
            Return ResourceManager.GetString("String108", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String109() As String
        Get
            Return ResourceManager.GetString("String109", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String110() As String
        Get
            Return ResourceManager.GetString("String110", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String111() As String
        Get
            Return ResourceManager.GetString("String111", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String112() As String
        Get
            Return ResourceManager.GetString("String112", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String113() As String
        Get
            Return ResourceManager.GetString("String113", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String114() As String
        Get
            Return ResourceManager.GetString("String114", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String115() As String
        Get
            Return ResourceManager.GetString("String115", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String116() As String
        Get
            Return ResourceManager.GetString("String116", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String117() As String
        Get
            Return ResourceManager.GetString("String117", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String118() As String
        Get
            Return ResourceManager.GetString("String118", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String119() As String
        Get
            Return ResourceManager.GetString("String119", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String120() As String
        Get
            Return ResourceManager.GetString("String120", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String121() As String
        Get
            Return ResourceManager.GetString("String121", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String122() As String
        Get
            Return ResourceManager.GetString("String122", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String131() As String
        Get
            Return ResourceManager.GetString("String131", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String132() As String
        Get
            Return ResourceManager.GetString("String132", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String133() As String
        Get
            Return ResourceManager.GetString("String133", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String134() As String
        Get
            Return ResourceManager.GetString("String134", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String141() As String
        Get
            Return ResourceManager.GetString("String141", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String142() As String
        Get
            Return ResourceManager.GetString("String142", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String144() As String
        Get
            Return ResourceManager.GetString("String144", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String151() As String
        Get
            Return ResourceManager.GetString("String151", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String152() As String
        Get
            Return ResourceManager.GetString("String152", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String153() As String
        Get
            Return ResourceManager.GetString("String153", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String154() As String
        Get
            Return ResourceManager.GetString("String154", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String155() As String
        Get
            Return ResourceManager.GetString("String155", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String161() As String
        Get
            Return ResourceManager.GetString("String161", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String165() As String
        Get
            Return ResourceManager.GetString("String165", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String166() As String
        Get
            Return ResourceManager.GetString("String166", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String167() As String
        Get
            Return ResourceManager.GetString("String167", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String168() As String
        Get
            Return ResourceManager.GetString("String168", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String169() As String
        Get
            Return ResourceManager.GetString("String169", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String170() As String
        Get
            Return ResourceManager.GetString("String170", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String171() As String
        Get
            Return ResourceManager.GetString("String171", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String172() As String
        Get
            Return ResourceManager.GetString("String172", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String173() As String
        Get
            Return ResourceManager.GetString("String173", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String174() As String
        Get
            Return ResourceManager.GetString("String174", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String175() As String
        Get
            Return ResourceManager.GetString("String175", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String176() As String
        Get
            Return ResourceManager.GetString("String176", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String177() As String
        Get
            Return ResourceManager.GetString("String177", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String178() As String
        Get
            Return ResourceManager.GetString("String178", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String179() As String
        Get
            Return ResourceManager.GetString("String179", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String180() As String
        Get
            Return ResourceManager.GetString("String180", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String181() As String
        Get
            Return ResourceManager.GetString("String181", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String182() As String
        Get
            Return ResourceManager.GetString("String182", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String183() As String
        Get
            Return ResourceManager.GetString("String183", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String184() As String
        Get
            Return ResourceManager.GetString("String184", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String185() As String
        Get
            Return ResourceManager.GetString("String185", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String186() As String
        Get
            Return ResourceManager.GetString("String186", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String191() As String
        Get
            Return ResourceManager.GetString("String191", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String192() As String
        Get
            Return ResourceManager.GetString("String192", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String193() As String
        Get
            Return ResourceManager.GetString("String193", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String201() As String
        Get
            Return ResourceManager.GetString("String201", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String202() As String
        Get
            Return ResourceManager.GetString("String202", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String203() As String
        Get
            Return ResourceManager.GetString("String203", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String204() As String
        Get
            Return ResourceManager.GetString("String204", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String211() As String
        Get
            Return ResourceManager.GetString("String211", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String212() As String
        Get
            Return ResourceManager.GetString("String212", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String221() As String
        Get
            Return ResourceManager.GetString("String221", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String222() As String
        Get
            Return ResourceManager.GetString("String222", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String223() As String
        Get
            Return ResourceManager.GetString("String223", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String224() As String
        Get
            Return ResourceManager.GetString("String224", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String225() As String
        Get
            Return ResourceManager.GetString("String225", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String226() As String
        Get
            Return ResourceManager.GetString("String226", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String227() As String
        Get
            Return ResourceManager.GetString("String227", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String228() As String
        Get
            Return ResourceManager.GetString("String228", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String229() As String
        Get
            Return ResourceManager.GetString("String229", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String230() As String
        Get
            Return ResourceManager.GetString("String230", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String231() As String
        Get
            Return ResourceManager.GetString("String231", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String232() As String
        Get
            Return ResourceManager.GetString("String232", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String233() As String
        Get
            Return ResourceManager.GetString("String233", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String234() As String
        Get
            Return ResourceManager.GetString("String234", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String235() As String
        Get
            Return ResourceManager.GetString("String235", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String236() As String
        Get
            Return ResourceManager.GetString("String236", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String237() As String
        Get
            Return ResourceManager.GetString("String237", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String238() As String
        Get
            Return ResourceManager.GetString("String238", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String239() As String
        Get
            Return ResourceManager.GetString("String239", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String240() As String
        Get
            Return ResourceManager.GetString("String240", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String241() As String
        Get
            Return ResourceManager.GetString("String241", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String242() As String
        Get
            Return ResourceManager.GetString("String242", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String243() As String
        Get
            Return ResourceManager.GetString("String243", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String244() As String
        Get
            Return ResourceManager.GetString("String244", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String245() As String
        Get
            Return ResourceManager.GetString("String245", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String246() As String
        Get
            Return ResourceManager.GetString("String246", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String247() As String
        Get
            Return ResourceManager.GetString("String247", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String248() As String
        Get
            Return ResourceManager.GetString("String248", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String249() As String
        Get
            Return ResourceManager.GetString("String249", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String250() As String
        Get
            Return ResourceManager.GetString("String250", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String251() As String
        Get
            Return ResourceManager.GetString("String251", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String252() As String
        Get
            Return ResourceManager.GetString("String252", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String253() As String
        Get
            Return ResourceManager.GetString("String253", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String254() As String
        Get
            Return ResourceManager.GetString("String254", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String255() As String
        Get
            Return ResourceManager.GetString("String255", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String372() As String
        Get
            Return ResourceManager.GetString("String372", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String373() As String
        Get
            Return ResourceManager.GetString("String373", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String374() As String
        Get
            Return ResourceManager.GetString("String374", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String378() As String
        Get
            Return ResourceManager.GetString("String378", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String379() As String
        Get
            Return ResourceManager.GetString("String379", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String501() As String
        Get
            Return ResourceManager.GetString("String501", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String502() As String
        Get
            Return ResourceManager.GetString("String502", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String503() As String
        Get
            Return ResourceManager.GetString("String503", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String504() As String
        Get
            Return ResourceManager.GetString("String504", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String505() As String
        Get
            Return ResourceManager.GetString("String505", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String506() As String
        Get
            Return ResourceManager.GetString("String506", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String507() As String
        Get
            Return ResourceManager.GetString("String507", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String508() As String
        Get
            Return ResourceManager.GetString("String508", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String509() As String
        Get
            Return ResourceManager.GetString("String509", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String510() As String
        Get
            Return ResourceManager.GetString("String510", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String511() As String
        Get
            Return ResourceManager.GetString("String511", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String512() As String
        Get
            Return ResourceManager.GetString("String512", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String513() As String
        Get
            Return ResourceManager.GetString("String513", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String514() As String
        Get
            Return ResourceManager.GetString("String514", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String515() As String
        Get
            Return ResourceManager.GetString("String515", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String521() As String
        Get
            Return ResourceManager.GetString("String521", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String522() As String
        Get
            Return ResourceManager.GetString("String522", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String523() As String
        Get
            Return ResourceManager.GetString("String523", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String524() As String
        Get
            Return ResourceManager.GetString("String524", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String525() As String
        Get
            Return ResourceManager.GetString("String525", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String526() As String
        Get
            Return ResourceManager.GetString("String526", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String527() As String
        Get
            Return ResourceManager.GetString("String527", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String528() As String
        Get
            Return ResourceManager.GetString("String528", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String529() As String
        Get
            Return ResourceManager.GetString("String529", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String530() As String
        Get
            Return ResourceManager.GetString("String530", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String531() As String
        Get
            Return ResourceManager.GetString("String531", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String532() As String
        Get
            Return ResourceManager.GetString("String532", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String533() As String
        Get
            Return ResourceManager.GetString("String533", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String534() As String
        Get
            Return ResourceManager.GetString("String534", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String535() As String
        Get
            Return ResourceManager.GetString("String535", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String536() As String
        Get
            Return ResourceManager.GetString("String536", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String537() As String
        Get
            Return ResourceManager.GetString("String537", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String538() As String
        Get
            Return ResourceManager.GetString("String538", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String539() As String
        Get
            Return ResourceManager.GetString("String539", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String540() As String
        Get
            Return ResourceManager.GetString("String540", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String541() As String
        Get
            Return ResourceManager.GetString("String541", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String542() As String
        Get
            Return ResourceManager.GetString("String542", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String543() As String
        Get
            Return ResourceManager.GetString("String543", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property String544() As String
        Get
            Return ResourceManager.GetString("String544", resourceCulture)
        End Get
    End Property
End Class
