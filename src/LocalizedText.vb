Option Strict On
Option Explicit On

Imports System

Partial Public Class LocalizedText

    ''' <summary>
    ''' Each property looks up the resource whose key is its own name, spelled exactly. If no
    ''' culture in the fallback chain has that key, GetString returns Nothing, so callers can
    ''' receive Nothing. Nothing is cached here; each read calls GetString again, so a culture
    ''' change shows on the next read.
    ''' </summary>
    Public Shared ReadOnly Property RRK_View_str_Other() As String
        Get
            ' GetString searches the culture held in resourceCulture; when that value is Nothing
            ' it uses the calling thread's CurrentUICulture at the moment of this read, so two
            ' threads with different UI cultures can get different text from the same property.
            Return ResourceManager.GetString("RRK_View_str_Other", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' For a lookup culture of ja-JP the search goes ja-JP, then ja, then the neutral resources,
    ''' and the first set that holds this key supplies the string.
    ''' </summary>
    Public Shared ReadOnly Property RRK_View_str_RubiDescription() As String
        Get
            ' The key is a string literal copied from the property name, so renaming the property
            ' in the editor leaves this literal as it was and the lookup keeps using the old key.
            Return ResourceManager.GetString("RRK_View_str_RubiDescription", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RRK_View_str_Ura() As String
        Get
            ' When an entry with this key exists but holds a non-string object, GetString throws
            ' InvalidOperationException rather than returning Nothing.
            Return ResourceManager.GetString("RRK_View_str_Ura", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' SubTitle01 to SubTitle03 are separate keys with no indexed accessor. A further subtitle
    ''' needs both a resource entry and its own property.
    ''' </summary>
    Public Shared ReadOnly Property RRK_View_SubTitle01() As String
        Get
            ' An entry stored as an empty string comes back as an empty string, not Nothing, so a
            ' caller that checks only for Nothing treats a blank subtitle as present.
            Return ResourceManager.GetString("RRK_View_SubTitle01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RRK_View_SubTitle02() As String
        Get
            ' Because the property is Shared, it runs without any LocalizedText instance, so every
            ' caller reads through the same ResourceManager and the same resourceCulture setting.
            Return ResourceManager.GetString("RRK_View_SubTitle02", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RRK_View_SubTitle03() As String
        Get
            ' The subtitle keys differ only in their last two digits, so a key typed as SubTitle3
            ' instead of SubTitle03 still compiles and just yields Nothing at run time.
            Return ResourceManager.GetString("RRK_View_SubTitle03", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RRK_View_Title() As String
        Get
            ' The property has only a getter, so no caller can change this title through it;
            ' different text means editing the entry in the resource file for each culture that
            ' carries it.
            Return ResourceManager.GetString("RRK_View_Title", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' The SAPUser keys and the SAPUserADM keys below are distinct entries, for example
    ''' SAPUser_str_Name and SAPUserADM_str_Name. Text meant to be the same on both screens has to
    ''' be kept in both places.
    ''' </summary>
    Public Shared ReadOnly Property SAPUser_Edit_Msg_Help01() As String
        Get
            ' How a missing entry shows up depends on the caller: joining the result with & treats
            ' Nothing as an empty string, while calling a member such as Length on it throws
            ' NullReferenceException.
            Return ResourceManager.GetString("SAPUser_Edit_Msg_Help01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property SAPUser_Edit_SubTitle01() As String
        Get
            ' Edit subtitles 01 and 02 are looked up independently, so a culture may translate one
            ' and fall back to the neutral text for the other, giving mixed languages on one
            ' screen.
            Return ResourceManager.GetString("SAPUser_Edit_SubTitle01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property SAPUser_Edit_SubTitle02() As String
        Get
            Return ResourceManager.GetString("SAPUser_Edit_SubTitle02", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property SAPUser_Edit_Title() As String
        Get
            ' Edit, Export, Import, List, Master and Search each read their own Title key in this
            ' group, so changing one screen's title text leaves the others unchanged.
            Return ResourceManager.GetString("SAPUser_Edit_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property SAPUser_Export_Title() As String
        Get
            Return ResourceManager.GetString("SAPUser_Export_Title", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' The message is returned exactly as stored; no formatting or substitution happens in this
    ''' class.
    ''' </summary>
    Public Shared ReadOnly Property SAPUser_Import_Msg_Err001() As String
        Get
            ' A placeholder such as {0} in the stored message reaches the caller unchanged, and
            ' filling it, for example through String.Format, has to happen after this property
            ' returns.
            Return ResourceManager.GetString("SAPUser_Import_Msg_Err001", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property SAPUser_Import_Title() As String
        Get
            ' GetString is declared to return String, so under Option Strict On the value passes
            ' to the caller with no conversion step between lookup and return.
            Return ResourceManager.GetString("SAPUser_Import_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property SAPUser_List_Msg_Help01() As String
        Get
            ' If no neutral resources can be found for this class at all, GetString throws
            ' MissingManifestResourceException instead of returning Nothing, which differs from
            ' the case of a single missing key.
            Return ResourceManager.GetString("SAPUser_List_Msg_Help01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property SAPUser_List_SubTitle01() As String
        Get
            Return ResourceManager.GetString("SAPUser_List_SubTitle01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property SAPUser_List_Title() As String
        Get
            Return ResourceManager.GetString("SAPUser_List_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property SAPUser_Master_Title() As String
        Get
            ' Master_Title is a key of its own, not built from List_Title or Search_Title, so the
            ' texts can differ per culture.
            Return ResourceManager.GetString("SAPUser_Master_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property SAPUser_Search_Msg_Help01() As String
        Get
            Return ResourceManager.GetString("SAPUser_Search_Msg_Help01", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' The key carries the Search_Msg_ segment, matching Seikyu_Search_Msg_ImportConfirm. The
    ''' parts-permission confirm key further down does not follow this pattern.
    ''' </summary>
    Public Shared ReadOnly Property SAPUser_Search_Msg_ImportConfirm() As String
        Get
            ' A satellite resource set only needs the keys it translates; when the current
            ' culture's set lacks this confirm text, the search moves on toward the neutral entry.
            Return ResourceManager.GetString("SAPUser_Search_Msg_ImportConfirm", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property SAPUser_Search_SubTitle01() As String
        Get
            Return ResourceManager.GetString("SAPUser_Search_SubTitle01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property SAPUser_Search_SubTitle02() As String
        Get
            ' This group reads four Search subtitles, SubTitle01 to SubTitle04, against three for
            ' RRK_View; the count per group is fixed by the properties present, not by the
            ' resource file.
            Return ResourceManager.GetString("SAPUser_Search_SubTitle02", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property SAPUser_Search_SubTitle03() As String
        Get
            Return ResourceManager.GetString("SAPUser_Search_SubTitle03", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property SAPUser_Search_SubTitle04() As String
        Get
            ' An extra entry such as SAPUser_Search_SubTitle05 in the resource file stays
            ' unreachable through this class until a matching property is written.
            Return ResourceManager.GetString("SAPUser_Search_SubTitle04", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property SAPUser_Search_Title() As String
        Get
            Return ResourceManager.GetString("SAPUser_Search_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property SAPUser_str_CorporateCode() As String
        Get
            ' SAPUser_str_CorporateCode and SAPUserADM_str_HojinCode are distinct keys with
            ' distinct names, and nothing here ties them together, so each is translated and
            ' maintained on its own.
            Return ResourceManager.GetString("SAPUser_str_CorporateCode", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property SAPUser_str_Name() As String
        Get
            Return ResourceManager.GetString("SAPUser_str_Name", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property SAPUser_str_SyainNo() As String
        Get
            ' Each read makes a fresh GetString call, so a screen that shows SyainNo in several
            ' places pays one lookup per place unless the caller keeps the value.
            Return ResourceManager.GetString("SAPUser_str_SyainNo", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' The SAPUserADM keys use Help without a number or a Msg_ segment, unlike the SAPUser keys
    ''' above. New keys should follow the pattern of their own group.
    ''' </summary>
    Public Shared ReadOnly Property SAPUserADM_List_Help() As String
        Get
            ' Looking up SAPUserADM_List_Msg_Help01 by analogy with the SAPUser group finds no
            ' entry, because this property reads the shorter key SAPUserADM_List_Help.
            Return ResourceManager.GetString("SAPUserADM_List_Help", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property SAPUserADM_List_Title() As String
        Get
            Return ResourceManager.GetString("SAPUserADM_List_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property SAPUserADM_Search_Help() As String
        Get
            Return ResourceManager.GetString("SAPUserADM_Search_Help", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property SAPUserADM_Search_Title() As String
        Get
            Return ResourceManager.GetString("SAPUserADM_Search_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property SAPUserADM_str_HojinCode() As String
        Get
            Return ResourceManager.GetString("SAPUserADM_str_HojinCode", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property SAPUserADM_str_Name() As String
        Get
            Return ResourceManager.GetString("SAPUserADM_str_Name", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property SAPUserADM_str_SeikyuCode() As String
        Get
            ' SAPUserADM_str_SeikyuCode is a different entry from Seikyu_str_SeikyuCode despite
            ' the shared suffix, so changing one label leaves the other as it was.
            Return ResourceManager.GetString("SAPUserADM_str_SeikyuCode", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property SAPUserADM_str_SyainNo() As String
        Get
            Return ResourceManager.GetString("SAPUserADM_str_SyainNo", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property SAPUserADM_SubTitle01() As String
        Get
            ' SAPUserADM subtitles sit directly under the prefix, with no List or Search segment,
            ' so SAPUserADM_SubTitle01 is one key for whatever screens read it rather than one per
            ' screen.
            Return ResourceManager.GetString("SAPUserADM_SubTitle01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property SAPUserADM_SubTitle02() As String
        Get
            Return ResourceManager.GetString("SAPUserADM_SubTitle02", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property SAPUserADM_SubTitle03() As String
        Get
            ' SAPUserADM_SubTitle03 and RRK_View_SubTitle03 share a suffix but not a key, so
            ' editing one subtitle leaves the other unchanged.
            Return ResourceManager.GetString("SAPUserADM_SubTitle03", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' This key has its own Search_MSD prefix and is not part of the SAPUser or Seikyu key groups.
    ''' </summary>
    Public Shared ReadOnly Property Search_MSD_Help() As String
        Get
            ' With CurrentUICulture set to en-US and no en-US or en set holding Search_MSD_Help,
            ' the neutral entry is returned; only if the neutral set also lacks it does the result
            ' become Nothing.
            Return ResourceManager.GetString("Search_MSD_Help", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Seikyu_Edit_Msg_Help01() As String
        Get
            ' Seikyu_Edit_Msg_Help01 follows the same Edit, Export, Import, List, Master and
            ' Search layout as the SAPUser keys, yet shares no entry with them, so wording is set
            ' per group.
            Return ResourceManager.GetString("Seikyu_Edit_Msg_Help01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Seikyu_Edit_SubTitle01() As String
        Get
            Return ResourceManager.GetString("Seikyu_Edit_SubTitle01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Seikyu_Edit_SubTitle02() As String
        Get
            Return ResourceManager.GetString("Seikyu_Edit_SubTitle02", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Seikyu_Edit_Title() As String
        Get
            Return ResourceManager.GetString("Seikyu_Edit_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Seikyu_Export_Title() As String
        Get
            Return ResourceManager.GetString("Seikyu_Export_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Seikyu_Import_Msg_Err001() As String
        Get
            ' Seikyu_Import_Msg_Err001 and SAPUser_Import_Msg_Err001 are separate entries; an
            ' import error text changed for one group stays as it was for the other.
            Return ResourceManager.GetString("Seikyu_Import_Msg_Err001", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Seikyu_Import_Title() As String
        Get
            Return ResourceManager.GetString("Seikyu_Import_Title", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' The Norrarix keys are used as they stand, and the resource file must carry the identical
    ''' spelling. Name1 to Name3 are three separate entries.
    ''' </summary>
    Public Shared ReadOnly Property Seikyu_Norrarix_SeikyuCodeK() As String
        Get
            ' SeikyuCodeK ends in K and SeikyuCode does not, so Seikyu_Norrarix_SeikyuCodeK and
            ' Seikyu_str_SeikyuCode resolve to two unrelated entries.
            Return ResourceManager.GetString("Seikyu_Norrarix_SeikyuCodeK", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Seikyu_Norrarix_SeikyuContact() As String
        Get
            Return ResourceManager.GetString("Seikyu_Norrarix_SeikyuContact", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Seikyu_Norrarix_SeikyuName1() As String
        Get
            ' A caller building one text from SeikyuName1, SeikyuName2 and SeikyuName3 makes three
            ' lookups, and any of the three missing from every culture gives Nothing for that part
            ' alone.
            Return ResourceManager.GetString("Seikyu_Norrarix_SeikyuName1", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Seikyu_Norrarix_SeikyuName2() As String
        Get
            Return ResourceManager.GetString("Seikyu_Norrarix_SeikyuName2", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Seikyu_Norrarix_SeikyuName3() As String
        Get
            Return ResourceManager.GetString("Seikyu_Norrarix_SeikyuName3", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' Placement in the class does not affect lookup; the Norrarix properties sitting before this
    ''' one change nothing, since each getter names its key directly.
    ''' </summary>
    Public Shared ReadOnly Property Seikyu_List_Msg_Help01() As String
        Get
            Return ResourceManager.GetString("Seikyu_List_Msg_Help01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Seikyu_List_SubTitle01() As String
        Get
            Return ResourceManager.GetString("Seikyu_List_SubTitle01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Seikyu_List_Title() As String
        Get
            Return ResourceManager.GetString("Seikyu_List_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Seikyu_Master_Title() As String
        Get
            Return ResourceManager.GetString("Seikyu_Master_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Seikyu_Search_Msg_Help01() As String
        Get
            Return ResourceManager.GetString("Seikyu_Search_Msg_Help01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Seikyu_Search_Msg_ImportConfirm() As String
        Get
            ' Both ImportConfirm keys are read through identical code; swapping Seikyu for SAPUser
            ' in the literal would show the other group's text without any error.
            Return ResourceManager.GetString("Seikyu_Search_Msg_ImportConfirm", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Seikyu_Search_SubTitle01() As String
        Get
            Return ResourceManager.GetString("Seikyu_Search_SubTitle01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Seikyu_Search_SubTitle02() As String
        Get
            Return ResourceManager.GetString("Seikyu_Search_SubTitle02", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Seikyu_Search_SubTitle03() As String
        Get
            Return ResourceManager.GetString("Seikyu_Search_SubTitle03", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Seikyu_Search_SubTitle04() As String
        Get
            ' As with SAPUser, the Seikyu Search screen has four subtitle keys while Edit has two
            ' and List one, each a separate GetString call.
            Return ResourceManager.GetString("Seikyu_Search_SubTitle04", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Seikyu_Search_Title() As String
        Get
            Return ResourceManager.GetString("Seikyu_Search_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Seikyu_str_SeikyuCode() As String
        Get
            Return ResourceManager.GetString("Seikyu_str_SeikyuCode", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Seikyu_str_SeikyuName() As String
        Get
            ' Seikyu_str_SeikyuName is a single key, while the Norrarix name text is split over
            ' three; the two sets are not derived from each other.
            Return ResourceManager.GetString("Seikyu_str_SeikyuName", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property Seikyu_str_Sort() As String
        Get
            Return ResourceManager.GetString("Seikyu_str_Sort", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' By default ResourceManager matches keys case-sensitively. A key that differs only in letter
    ''' case from the resource entry yields Nothing rather than an error.
    ''' </summary>
    Public Shared ReadOnly Property SelectOrga_Msg_alert001() As String
        Get
            ' The suffix here is three digits, 001, as in the Err001 keys, while help keys use
            ' two, so a key written as alert01 would find no entry.
            Return ResourceManager.GetString("SelectOrga_Msg_alert001", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property SelectOrga_Msg_Help01() As String
        Get
            Return ResourceManager.GetString("SelectOrga_Msg_Help01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property SelectOrga_Msg_Help02() As String
        Get
            ' Help01 and Help02 are two entries read by two properties; a caller wanting both in
            ' one message has to join them itself.
            Return ResourceManager.GetString("SelectOrga_Msg_Help02", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property SelectOrga_str_OrgaID() As String
        Get
            Return ResourceManager.GetString("SelectOrga_str_OrgaID", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property SelectOrga_Title() As String
        Get
            Return ResourceManager.GetString("SelectOrga_Title", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' In this group, help keys end in Help01 directly, with no Msg_ segment, unlike the SAPUser
    ''' and Seikyu groups.
    ''' </summary>
    Public Shared ReadOnly Property SelectPartsPermission_Edit_Help01() As String
        Get
            Return ResourceManager.GetString("SelectPartsPermission_Edit_Help01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property SelectPartsPermission_Edit_SubTitle01() As String
        Get
            Return ResourceManager.GetString("SelectPartsPermission_Edit_SubTitle01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property SelectPartsPermission_Edit_SubTitle02() As String
        Get
            Return ResourceManager.GetString("SelectPartsPermission_Edit_SubTitle02", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property SelectPartsPermission_Edit_Title() As String
        Get
            ' SelectPartsPermission has Edit, Export, Import, List, Master and Search titles like
            ' SAPUser and Seikyu, each under its own key with the group prefix.
            Return ResourceManager.GetString("SelectPartsPermission_Edit_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property SelectPartsPermission_Export_Title() As String
        Get
            Return ResourceManager.GetString("SelectPartsPermission_Export_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property SelectPartsPermission_Import_Title() As String
        Get
            Return ResourceManager.GetString("SelectPartsPermission_Import_Title", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' This key has no Search_Msg_ segment, unlike SAPUser_Search_Msg_ImportConfirm and
    ''' Seikyu_Search_Msg_ImportConfirm.
    ''' </summary>
    Public Shared ReadOnly Property SelectPartsPermission_ImportConfirm() As String
        Get
            Return ResourceManager.GetString("SelectPartsPermission_ImportConfirm", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property SelectPartsPermission_List_Help01() As String
        Get
            ' Because this group reads help keys with no Msg_ segment, a lookup of
            ' SelectPartsPermission_List_Msg_Help01 would return Nothing.
            Return ResourceManager.GetString("SelectPartsPermission_List_Help01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property SelectPartsPermission_List_SubTitle01() As String
        Get
            Return ResourceManager.GetString("SelectPartsPermission_List_SubTitle01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property SelectPartsPermission_List_Title() As String
        Get
            Return ResourceManager.GetString("SelectPartsPermission_List_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property SelectPartsPermission_Master_Title() As String
        Get
            Return ResourceManager.GetString("SelectPartsPermission_Master_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property SelectPartsPermission_Search_Help01() As String
        Get
            Return ResourceManager.GetString("SelectPartsPermission_Search_Help01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property SelectPartsPermission_Search_SubTitle01() As String
        Get
            Return ResourceManager.GetString("SelectPartsPermission_Search_SubTitle01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property SelectPartsPermission_Search_SubTitle02() As String
        Get
            Return ResourceManager.GetString("SelectPartsPermission_Search_SubTitle02", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property SelectPartsPermission_Search_SubTitle03() As String
        Get
            Return ResourceManager.GetString("SelectPartsPermission_Search_SubTitle03", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property SelectPartsPermission_Search_SubTitle04() As String
        Get
            Return ResourceManager.GetString("SelectPartsPermission_Search_SubTitle04", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property SelectPartsPermission_Search_Title() As String
        Get
            Return ResourceManager.GetString("SelectPartsPermission_Search_Title", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property SelectPartsPermission_str_File() As String
        Get
            ' SelectPartsPermission_str_File and SelectPartsPermission_str_userfile are separate
            ' keys that differ in more than letter case, so each resolves independently.
            Return ResourceManager.GetString("SelectPartsPermission_str_File", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property SelectPartsPermission_str_KyotenCode() As String
        Get
            ' KyotenCode and PartsID are read by separate properties, so each label can fall back
            ' to neutral text on its own.
            Return ResourceManager.GetString("SelectPartsPermission_str_KyotenCode", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property SelectPartsPermission_str_PartsID() As String
        Get
            Return ResourceManager.GetString("SelectPartsPermission_str_PartsID", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' The lowercase userfile is part of the key, and case-sensitive lookup needs the resource
    ''' entry to match it.
    ''' </summary>
    Public Shared ReadOnly Property SelectPartsPermission_str_userfile() As String
        Get
            Return ResourceManager.GetString("SelectPartsPermission_str_userfile", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property SelectShonin_Title() As String
        Get
            Return ResourceManager.GetString("SelectShonin_Title", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' Sendpass_Input differs in case from the SendPass_ keys below, so the resource entry must use
    ''' exactly this casing.
    ''' </summary>
    Public Shared ReadOnly Property Sendpass_Input() As String
        Get
            Return ResourceManager.GetString("Sendpass_Input", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property SendPass_Msg_Complete() As String
        Get
            ' Completion and result texts use separate keys, so a screen that shows both makes two
            ' reads and may get them from different cultures in the fallback chain.
            Return ResourceManager.GetString("SendPass_Msg_Complete", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' Result01 to Result03 are separate keys, read one at a time, with no indexed accessor.
    ''' </summary>
    Public Shared ReadOnly Property SendPass_Msg_Result01() As String
        Get
            Return ResourceManager.GetString("SendPass_Msg_Result01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property SendPass_Msg_Result02() As String
        Get
            ' Result01 to Result03 each fall back on their own, so a culture that translates only
            ' Result01 returns its own text for that key and neutral text for the other two.
            Return ResourceManager.GetString("SendPass_Msg_Result02", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property SendPass_Msg_Result03() As String
        Get
            Return ResourceManager.GetString("SendPass_Msg_Result03", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property SendPass_SubTitle01() As String
        Get
            Return ResourceManager.GetString("SendPass_SubTitle01", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property SendPass_Title() As String
        Get
            Return ResourceManager.GetString("SendPass_Title", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' shopNumber starts with a lowercase letter and has no screen prefix; the resource key must
    ''' match that spelling exactly.
    ''' </summary>
    Public Shared ReadOnly Property shopNumber() As String
        Get
            Return ResourceManager.GetString("shopNumber", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property TempFile_Title() As String
        Get
            ' TempFile_Title is looked up like the rest; since property order does not affect
            ' lookup, a new key can be added anywhere in the class, provided its literal matches
            ' the resource entry.
            Return ResourceManager.GetString("TempFile_Title", resourceCulture)
        End Get
    End Property
End Class
