''' <summary>
''' Holds a model's name, generation number and selection flag, plus two shared lists of
''' configuration parameter keys, one per generation. Field initializers run first, then the
''' constructor body overwrites them. Both constructors set the name and generation, so "" and -1
''' are seen only if the fields are later reassigned. Gen1 keys use a "section/key" form, while Gen2
''' keys use a dotted "group.index.field" form. A caller must therefore know which list it holds
''' before splitting a key.
''' </summary>
Public Class clsModel

#Region "Config Variables"
    Public m_szName As String = ""
    Public m_iGeneration As Integer = -1
    ''' <summary>
    ''' Only the three-argument constructor sets this, so a model built with two arguments starts
    ''' unselected.
    ''' </summary>
    Public m_bIsSelected As Boolean = False
#End Region

#Region "Gen1 Config Params"
	''' <summary>
	''' Shared and public, so every clsModel instance sees the same array. Any element changed
	''' through one reference is seen through all of them. Numbered entries such as audio_settings_1
	''' and SIP_account_2 carry the index inside the section name, not as a separate part.
	''' </summary>
	Public Shared c_aszGen1ConfigParams As String() = {"audio_settings_1/DTMF_mode", _
														   "audio_settings_2/DTMF_mode", _
														   "autodial_settings/autodial_emergency_dial", _
														   "autodial_settings/autodial_emergencyDial_timer", _
														   "autodial_settings/oneTouchSpeedDialEnable", _
														   "autodial_settings/autodial_hs_msg", _
														   "autodial_settings/autodial_hs_m1", _
														   "autodial_settings/autodial_hs_m2", _
														   "development_web_option/DevWebOption_ServerOption", _
														   "dial_plans/dial_plan", _
														   "network_settings/vlan_phone", _
														   "network_settings/vlan_pc", _
														   "network_settings/prio_phone", _
														   "network_settings/prio_pc", _
														   "network_settings/enable8021pq", _
														   "phone_settings/dialToneIndex", _
														   "provisioning_settings/DHCP_option", _
														   "provisioning_settings/URL", _
														   "provisioning_settings/cert_path", _
														   "provisioning_settings/verify_server_cert", _
														   "provisioning_settings/provision_enable", _
														   "provisioning_settings/username", _
														   "provisioning_settings/password", _
														   "SIP_account_1/ExtCallPrefix", _
														   "SIP_account_2/ExtCallPrefix", _
														   "SIP_settings/BackupServerEnable", _
														   "SIP_settings/BackupServerAddress", _
														   "SIP_settings/BackupServerPort", _
														   "SIP_settings/MWIServerAddress", _
														   "SIP_settings/MWIServerPort", _
														   "SIP_settings/proxy_address", _
														   "SIP_settings/registrar", _
														   "SIP_settings/registrarPort"}
#End Region

#Region "Gen2 Config Params"
	''' <summary>
	''' Here the index is its own dotted segment. Handsets run 1 to 4, SIP accounts 1 to 2, and pfk
	''' keys 12 to 14, so a key like "sip_account.2.dial_plan" splits into three parts. The entries
	''' are not sorted by group.
	''' </summary>
	Public Shared c_aszGen2ConfigParams As String() = {"hs_settings.1.assigned_account", _
														"hs_settings.1.default_account", _
														"hs_settings.1.handset_name", _
														"hs_settings.2.assigned_account", _
														"hs_settings.2.default_account", _
														"hs_settings.2.handset_name", _
														"hs_settings.3.assigned_account", _
														"hs_settings.3.default_account", _
														"hs_settings.3.handset_name", _
														"hs_settings.4.assigned_account", _
														"hs_settings.4.default_account", _
														"hs_settings.4.handset_name", _
														"sip_account.1.dtmf_transport_method", _
														"sip_account.2.dtmf_transport_method", _
														"sip_account.1.emergency_dial_plan", _
														"sip_account.2.emergency_dial_plan", _
														"pfk.12.quick_dial", _
														"pfk.13.quick_dial", _
														"pfk.14.quick_dial", _
														"sip_account.1.dial_plan", _
														"sip_account.2.dial_plan", _
														"sip_account.1.primary_outbound_proxy_server_address", _
														"sip_account.2.primary_outbound_proxy_server_address", _
														"sip_account.1.primary_outbound_proxy_server_port", _
														"sip_account.2.primary_outbound_proxy_server_port", _
														"sip_account.1.primary_registration_server_address", _
														"sip_account.2.primary_registration_server_address", _
														"sip_account.1.primary_registration_server_port", _
														"sip_account.2.primary_registration_server_port"}
#End Region

#Region "Constructors"
    ''' <summary>
    ''' Passes the name and generation through as given, with no checks. A null name or any integer
    ''' generation is stored unchanged.
    ''' </summary>
    Public Sub New(ByVal szName As String, ByVal iGen As Integer)
        m_szName = szName
        m_iGeneration = iGen
    End Sub
    ''' <summary>
    ''' Identical to the two-argument form except that it also sets the selection flag from the
    ''' caller.
    ''' </summary>
    Public Sub New(ByVal szName As String, ByVal iGen As Integer, ByVal bIsSelected As Boolean)
        m_szName = szName
        m_iGeneration = iGen
        m_bIsSelected = bIsSelected
    End Sub
#End Region

End Class
