' Declares the entry points of the native "youtubeplay" library, plus the numeric ids and the
' fraction type that those calls take. Most calls take or return plain Integers. Values from the
' Params enum go in the param argument of youtubeplay_SetParameter and youtubeplay_GetParameter,
' with the value given either as an Integer or as a Percent. Values from the Advanced enum go to
' youtubeplay_SetAdvanced. Integer results can be checked against ERR_NONE.
Imports System.Runtime.InteropServices

Public Module myoutubeplay

Public Declare Function youtubeplay_Init Lib "youtubeplay" () As Integer
Public Declare Function youtubeplay_SetParameter Lib "youtubeplay" (ByVal param As Integer, ByVal val As Integer) As Integer
''' <summary>
''' The compiler picks this overload or the Integer one by the type of val. A Percent passed ByVal
''' is marshalled as two consecutive Integers, Num then Den.
''' </summary>
Public Declare Function youtubeplay_SetParameter Lib "youtubeplay" (ByVal param As Integer, ByVal val As Percent) As Integer
''' <summary>
''' Because val is ByRef, the native side writes the result into the caller's variable, so a
''' variable must be passed, not a constant.
''' </summary>
Public Declare Function youtubeplay_GetParameter Lib "youtubeplay" (ByVal param As Integer, ByRef val As Integer) As Integer
Public Declare Function youtubeplay_GetParameter Lib "youtubeplay" (ByVal param As Integer, ByRef val As Percent) As Integer
Public Declare Function youtubeplay_SetAdvanced Lib "youtubeplay" (ByVal param As Integer, ByVal val As Integer) As Integer
''' <summary>
''' url is marshalled as a null-terminated UTF-16 string, and x, y, w and h give the rectangle as
''' four separate Integers.
''' </summary>
Public Declare Function youtubeplay_Open Lib "youtubeplay" (<MarshalAs(UnmanagedType.LPWStr)> ByVal url As String, ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal h As Integer, ByVal repeat As Integer, ByVal hwnd As Integer) As Integer
Public Declare Function youtubeplay_Play Lib "youtubeplay" () As Integer
Public Declare Function youtubeplay_Kill Lib "youtubeplay" () As Integer
Public Declare Function youtubeplay_Close Lib "youtubeplay" () As Integer
Public Declare Function youtubeplay_Process Lib "youtubeplay" () As Integer
Public Declare Function youtubeplay_Fullscreen Lib "youtubeplay" (ByVal fs As Integer) As Integer
''' <summary>
''' Both arguments are outputs, so callers must pass variables to receive the maximum and current
''' values.
''' </summary>
Public Declare Function youtubeplay_GetPosition Lib "youtubeplay" (ByRef maxpos As Integer, ByRef curpos As Integer) As Integer
''' <summary>
''' This takes the denominator first, the reverse of the Num, Den field order in Percent. Keep that
''' order when passing a Percent's fields here.
''' </summary>
Public Declare Function youtubeplay_SetPosition Lib "youtubeplay" (ByVal den As Integer, ByVal num As Integer) As Integer
Public Declare Function youtubeplay_SetExtents Lib "youtubeplay" (ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal h As Integer) As Integer
Public Declare Sub youtubeplay_SleepTimerReset Lib "youtubeplay" ()

    ''' <summary>
    ''' Zero; the Integer results of the functions above can be compared against it.
    ''' </summary>
    Public Const ERR_NONE As Integer = 0

    ''' <summary>
    ''' The ids are neither contiguous nor sorted, for example 32, 128, 33. Never loop over a
    ''' numeric range to visit them. An enum value widens to Integer, so it can be passed as param
    ''' without a cast.
    ''' </summary>
    Public Enum Params As Integer
        PLAYER_BUFFER_SIZE = 32
        PLAYER_MD_BUFFER_SIZE = 128
        PLAYER_MICRODRIVE = 33
        PLAYER_REPEAT = 34
        PLAYER_SHUFFLE = 35
        PLAYER_PLAYATOPEN = 36
        PLAYER_PLAYATOPEN_FULL = 123
        PLAYER_EXIT_AT_END = 185
        PLAYER_KEEPLIST = 72
        PLAYER_PLAY = 50
        PLAYER_PLAY_SPEED = 63
        PLAYER_FFWD = 73
        PLAYER_FFWD_SPEED = 74
        PLAYER_PERCENT = 37
        PLAYER_POSITION = 40
        PLAYER_DURATION = 70
        PLAYER_TIMER = 126
        PLAYER_TIMER_LEFT = 127
        PLAYER_BENCHMARK = 85
        PLAYER_BENCHMARK_SRC = 182
        PLAYER_TITLE = 41
        PLAYER_VSTREAM = 118
        PLAYER_ASTREAM = 119
        PLAYER_SUBSTREAM = 130
        PLAYER_AOUTPUTID = 131
        PLAYER_VOUTPUTID = 132
        PLAYER_AOUTPUTID_MAX = 160
        PLAYER_VOUTPUTID_MAX = 161
        PLAYER_LIST_COUNT = 46
        PLAYER_LIST_CURRENT = 47
        PLAYER_LIST_CURRIDX = 162
        PLAYER_FULL_ZOOM = 53
        PLAYER_SKIN_ZOOM = 54
        PLAYER_SMOOTH50 = 71
        PLAYER_SMOOTHALWAYS = 122
        PLAYER_FULL_DIR = 57
        PLAYER_SKIN_DIR = 69
        PLAYER_REL_DIR = 125
        PLAYER_CLIPPING = 59
        PLAYER_SKIN_VIEWPORT = 60
        PLAYER_AUTOPREROTATE = 61
        PLAYER_FULLSCREEN = 62
        PLAYER_VOLUME = 64
        PLAYER_MUTE = 65
        PLAYER_PAN = 157
        PLAYER_PREAMP = 158
        PLAYER_AUDIO_QUALITY = 66
        PLAYER_VIDEO_QUALITY = 188
        PLAYER_VIDEO_ACCEL = 68
        PLAYER_KEEPPLAY_AUDIO = 99
        PLAYER_KEEPPLAY_VIDEO = 114
        PLAYER_SHOWINBACKGROUND = 191
        PLAYER_SINGLECLICKFULLSCREEN = 192
        PLAYER_BURSTSTART = 163
        PLAYER_UNDERRUN = 103
        PLAYER_AUDIO_UNDERRUN = 187
        PLAYER_MOVEBACK_STEP = 104
        PLAYER_MOVEFFWD_STEP = 124
        PLAYER_STEREO = 116
        PLAYER_ASPECT = 190
        PLAYER_BACKGROUND = 152
        PLAYER_FOREGROUND = 180
        PLAYER_POWEROFF = 181
        PLAYER_VIDEO_CAPS = 100
        PLAYER_DISCARDLIST = 186
        PLAYER_VIDEO_OVERLAY = 189
        PLAYER_SYNCING = 129
        PLAYER_LOADMODE = 150
        PLAYER_STREAMING = 184
        PLAYER_NOTIFY = 151
        PLAYER_LIST_NOTIFY = 120
        PLAYER_CURRENTDIR = 109
        PLAYER_UPDATEVIDEO = 144
        PLAYER_UPDATEEQUALIZER = 165
        PLAYER_ROTATEBEGIN = 145
        PLAYER_ROTATEEND = 146
        PLAYER_RESETVIDEO = 147
        PLAYER_NOT_SUPPORTED_DATA = 159
        PLAYER_MOVEBACK = 154
        PLAYER_MOVEFFWD = 155
        PLAYER_INSEEK = 156
        PLAYER_NEXT = 176
        PLAYER_PREV = 177
        PLAYER_STOP = 178
        PLAYER_RESYNC = 179
    End Enum
    ''' <summary>
    ''' These ids are only passed to youtubeplay_SetAdvanced, since this module declares no matching
    ''' getter.
    ''' </summary>
    Public Enum Advanced As Integer
        ADVANCED_DROPTOL = 42
        ADVANCED_SKIPTOL = 43
        ADVANCED_AVOFFSET = 44
    End Enum
    ''' <summary>
    ''' Each value is a distinct power of two, so the flags can be combined with Or. For example,
    ''' DIR_SWAPXY Or DIR_MIRRORUPDOWN gives 5.
    ''' </summary>
    Public Enum Direction As Integer
        DIR_SWAPXY = 1
        DIR_MIRRORLEFTRIGHT = 2
        DIR_MIRRORUPDOWN = 4
    End Enum
    ''' <summary>
    ''' The field order is the memory layout the native side receives. Reordering Num and Den would
    ''' swap the values it reads.
    ''' </summary>
    Public Structure Percent
        Dim Num As Integer
        Dim Den As Integer
    End Structure

End Module
