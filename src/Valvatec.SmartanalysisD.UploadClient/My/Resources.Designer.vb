Option Strict On
Option Explicit On

Namespace My.Resources

    '''<summary>
    '''  The strings of My/Resources.resx, read through the resource manager of Controllers.ResourceStrings,
    '''  which names the same resources.
    '''</summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                Return Global.Controllers.ResourceStrings.ResourceManager
            End Get
        End Property

        Friend ReadOnly Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return Global.Controllers.ResourceStrings.Culture
            End Get
        End Property

        Friend ReadOnly Property AVAILABILITY_DATE_FORMAT() As String
            Get
                Return ResourceManager.GetString("AVAILABILITY_DATE_FORMAT", Culture)
            End Get
        End Property

        Friend ReadOnly Property AVAILABILITY_HOURS_MINS_FORMAT() As String
            Get
                Return ResourceManager.GetString("AVAILABILITY_HOURS_MINS_FORMAT", Culture)
            End Get
        End Property

        Friend ReadOnly Property AVAILABILITY_HOURS_MINS_LEFT_FORMAT() As String
            Get
                Return ResourceManager.GetString("AVAILABILITY_HOURS_MINS_LEFT_FORMAT", Culture)
            End Get
        End Property

        Friend ReadOnly Property AVAILABILITY_NUM_LEFT_FORMAT() As String
            Get
                Return ResourceManager.GetString("AVAILABILITY_NUM_LEFT_FORMAT", Culture)
            End Get
        End Property

        Friend ReadOnly Property Copyright() As String
            Get
                Return ResourceManager.GetString("Copyright", Culture)
            End Get
        End Property

        Friend ReadOnly Property DATE_TIME_FORMAT() As String
            Get
                Return ResourceManager.GetString("DATE_TIME_FORMAT", Culture)
            End Get
        End Property

        Friend ReadOnly Property DRIVER_AVAILABILITY_INFO_FORMAT() As String
            Get
                Return ResourceManager.GetString("DRIVER_AVAILABILITY_INFO_FORMAT", Culture)
            End Get
        End Property

        Friend ReadOnly Property DRIVER_AVAILABILITY_INFO_WEEK_FORMAT() As String
            Get
                Return ResourceManager.GetString("DRIVER_AVAILABILITY_INFO_WEEK_FORMAT", Culture)
            End Get
        End Property

        Friend ReadOnly Property DRIVER_INFO_FORMAT() As String
            Get
                Return ResourceManager.GetString("DRIVER_INFO_FORMAT", Culture)
            End Get
        End Property

        Friend ReadOnly Property ERROR_DETAIL_STRING_FORMAT() As String
            Get
                Return ResourceManager.GetString("ERROR_DETAIL_STRING_FORMAT", Culture)
            End Get
        End Property

        Friend ReadOnly Property GRIDEX_MESSAGE_DATETIME() As String
            Get
                Return ResourceManager.GetString("GRIDEX_MESSAGE_DATETIME", Culture)
            End Get
        End Property

        Friend ReadOnly Property GRIDEX_WORKING_PERIOD_MESSAGE_TYPE() As String
            Get
                Return ResourceManager.GetString("GRIDEX_WORKING_PERIOD_MESSAGE_TYPE", Culture)
            End Get
        End Property

        Friend ReadOnly Property LABEL_DRIVER_CARD_DOWNLOAD_SUPER_TIP_HEADER() As String
            Get
                Return ResourceManager.GetString("LABEL_DRIVER_CARD_DOWNLOAD_SUPER_TIP_HEADER", Culture)
            End Get
        End Property

        Friend ReadOnly Property LABEL_DRIVER_CARD_DOWNLOAD_SUPER_TIP_TEXT() As String
            Get
                Return ResourceManager.GetString("LABEL_DRIVER_CARD_DOWNLOAD_SUPER_TIP_TEXT", Culture)
            End Get
        End Property

        Friend ReadOnly Property LABEL_DRIVER_SUMMARY() As String
            Get
                Return ResourceManager.GetString("LABEL_DRIVER_SUMMARY", Culture)
            End Get
        End Property

        Friend ReadOnly Property LABEL_PRECHECK_SUPER_TIP_HEADER() As String
            Get
                Return ResourceManager.GetString("LABEL_PRECHECK_SUPER_TIP_HEADER", Culture)
            End Get
        End Property

        Friend ReadOnly Property LABEL_PRECHECK_SUPER_TIP_TEXT() As String
            Get
                Return ResourceManager.GetString("LABEL_PRECHECK_SUPER_TIP_TEXT", Culture)
            End Get
        End Property

        Friend ReadOnly Property MSG_DATA_NOT_AVAILABLE() As String
            Get
                Return ResourceManager.GetString("MSG_DATA_NOT_AVAILABLE", Culture)
            End Get
        End Property

        Friend ReadOnly Property RPT_DRIVER_INFO_PARAM_NAME() As String
            Get
                Return ResourceManager.GetString("RPT_DRIVER_INFO_PARAM_NAME", Culture)
            End Get
        End Property

        Friend ReadOnly Property RPT_EVENTS_FAULTS() As String
            Get
                Return ResourceManager.GetString("RPT_EVENTS_FAULTS", Culture)
            End Get
        End Property

        Friend ReadOnly Property RPT_REMAIN_DRIVE_DAY_PARAM_NAME() As String
            Get
                Return ResourceManager.GetString("RPT_REMAIN_DRIVE_DAY_PARAM_NAME", Culture)
            End Get
        End Property

        Friend ReadOnly Property RPT_REMAIN_DRIVE_WEEK_PARAM_NAME() As String
            Get
                Return ResourceManager.GetString("RPT_REMAIN_DRIVE_WEEK_PARAM_NAME", Culture)
            End Get
        End Property

        Friend ReadOnly Property RPT_REMAIN_DUTY_WEEK_PARAM_NAME() As String
            Get
                Return ResourceManager.GetString("RPT_REMAIN_DUTY_WEEK_PARAM_NAME", Culture)
            End Get
        End Property

        Friend ReadOnly Property RPT_SHIFT_ID_PARAM_NAME() As String
            Get
                Return ResourceManager.GetString("RPT_SHIFT_ID_PARAM_NAME", Culture)
            End Get
        End Property

        Friend ReadOnly Property RPT_SHIFT_TACHORECORDS() As String
            Get
                Return ResourceManager.GetString("RPT_SHIFT_TACHORECORDS", Culture)
            End Get
        End Property

        Friend ReadOnly Property RPT_SHIFT_TACHORECORDS_RPTDATASOURCE() As String
            Get
                Return ResourceManager.GetString("RPT_SHIFT_TACHORECORDS_RPTDATASOURCE", Culture)
            End Get
        End Property

        Friend ReadOnly Property RPT_TCHORECORD_ACTIVITIES() As String
            Get
                Return ResourceManager.GetString("RPT_TCHORECORD_ACTIVITIES", Culture)
            End Get
        End Property

        Friend ReadOnly Property RPT_TCHORECORD_ID_PARAM_NAME() As String
            Get
                Return ResourceManager.GetString("RPT_TCHORECORD_ID_PARAM_NAME", Culture)
            End Get
        End Property

        Friend ReadOnly Property RPT_TIMES_DRIVE_EXT_WEEK_PARAM_NAME() As String
            Get
                Return ResourceManager.GetString("RPT_TIMES_DRIVE_EXT_WEEK_PARAM_NAME", Culture)
            End Get
        End Property

        Friend ReadOnly Property RPT_TIMES_REDUCED_REST_DAY_PARAM_NAME() As String
            Get
                Return ResourceManager.GetString("RPT_TIMES_REDUCED_REST_DAY_PARAM_NAME", Culture)
            End Get
        End Property

        Friend ReadOnly Property RPT_WEEK_COMMENCING() As String
            Get
                Return ResourceManager.GetString("RPT_WEEK_COMMENCING", Culture)
            End Get
        End Property

        Friend ReadOnly Property SHIFT_RPTDATASOURCE() As String
            Get
                Return ResourceManager.GetString("SHIFT_RPTDATASOURCE", Culture)
            End Get
        End Property

        Friend ReadOnly Property System_Check_Form_Text() As String
            Get
                Return ResourceManager.GetString("System_Check_Form_Text", Culture)
            End Get
        End Property

        Friend ReadOnly Property TEXT_FILE_ID() As String
            Get
                Return ResourceManager.GetString("TEXT_FILE_ID", Culture)
            End Get
        End Property

        Friend ReadOnly Property TEXT_FORMAT_FILE_READ() As String
            Get
                Return ResourceManager.GetString("TEXT_FORMAT_FILE_READ", Culture)
            End Get
        End Property

        Friend ReadOnly Property TEXT_FORMAT_UPLOADQUEUE() As String
            Get
                Return ResourceManager.GetString("TEXT_FORMAT_UPLOADQUEUE", Culture)
            End Get
        End Property

        Friend ReadOnly Property TEXT_FORMAT_WINDOW_DEMO() As String
            Get
                Return ResourceManager.GetString("TEXT_FORMAT_WINDOW_DEMO", Culture)
            End Get
        End Property

        Friend ReadOnly Property webAdminLink() As String
            Get
                Return ResourceManager.GetString("webAdminLink", Culture)
            End Get
        End Property
    End Module

    ''' <summary>The colour scheme names of the Downloader forms.</summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Downloader

        Friend ReadOnly Property wPSMDigital() As String
            Get
                Return ResourceManager.GetString("wPSMDigital", Culture)
            End Get
        End Property
    End Module
End Namespace
