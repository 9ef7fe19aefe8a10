Imports System.IO

' The host keys, file names and service names the log viewer uses. The patterned subroot keys end in
' the separator and the application name, e.g. "TEMS_LOG|Collector".
Partial Public Class ServicesLogEdit

	Private Const CP_CURRENT_APPL As String = "CURRENT_APPLICATION"
	Private Const CP_ROOT_BOS As String = "BOS"
	Private Const CP_ROOT_TRUNKING As String = "TRUNKING"
	Private Const CP_ROOT_TEMS As String = "TEMS"
	Private Const CP_SUBROOT_BOSSRV As String = "BOS_LOG"
	Private Const CP_SUBROOT_FWDSRV As String = "TRUNKING_LOG"
	Private Const CP_SUBROOT_COREDMP As String = "TEMS_COREDUMP"
	Private Const CP_SUBROOT_TEMS As String = "TEMS_LOG|*"
	Private Const CP_SUBROOT_TSCHUSRV As String = "TSCHUSRV_LOG|*"
	Private Const CP_RM_PRJ_PATH_SEPARATOR As String = "|"
	Private Const CP_MAIN_POPUP_MENU As String = "LOG_POPUP"
	Private Const CP_CHILDFORM_POPUP_MENU As String = "LOG_POPUP_*"
	Private Const CP_TB_BTN_SCROLL_TO_BOTTOM As String = "LOG_SCROLL_TO_BOTTOM"
	Private Const CP_TB_BTN_CLEAR_LOG As String = "LOG_CLEAR"
	Private Const CP_TB_BTN_OPEN_LOGS As String = "LOG_OPEN_FOLDER"
	Private Const CP_GENREP_EXT As String = ".log"
	Private Const CP_FWDLOGFILE As String = "Forwarder.log"
	Private Const CP_SVC_SETTINGS_TAG As String = "SVC_SETTINGS|"
	Private Const CP_LOG_TO_TAG As String = "SVC_LOGGING|"
	Private Const LV_LINKNAME_DAS As String = "DAS"
	Private Const LV_LINKNAME_MEM_LOGGING As String = "MEM_LOGGING"
	Private Const LV_LINKNAME_START_SERVICE As String = "START_SERVICE"
	Private Const SVC_NAME_PREFIX As String = "Telbebex_TS_watcher_"

	''' <summary>
	''' The log file of the application's watcher service in the common Obneren folder.
	''' </summary>
	Private Function GetLogFilePath(ByVal applName As String) As String
		Return Path.Combine(ObnerenCommonPath.GetObnerenCommonFolder(), applName & CP_GENREP_EXT)
	End Function

End Class
