using System;

namespace ComCtrlsNet
{
    /// <summary>
    /// Native toolbar message numbers, counted from WM_USER (0x400); unset members follow on from
    /// the one before.
    /// </summary>
    public enum ToolBarMessages
    {
        WM_USER = 0x400,
        TB_ENABLEBUTTON = WM_USER + 1,
        TB_CHECKBUTTON,
        TB_PRESSBUTTON,
        TB_HIDEBUTTON,
        TB_INDETERMINATE,
        TB_MARKBUTTON,
        /// <summary>
        /// Explicit restarts keep each number fixed; without them the implicit count would drift.
        /// </summary>
        TB_ISBUTTONENABLED = WM_USER + 9,
        TB_ISBUTTONCHECKED,
        TB_ISBUTTONPRESSED,
        TB_ISBUTTONHIDDEN,
        TB_ISBUTTONINDETERMINATE,
        TB_ISBUTTONHIGHLIGHTED,
        TB_SETSTATE = WM_USER + 17,
        TB_GETSTATE,
        TB_ADDBITMAP,
        TB_ADDBUTTONSA,
        TB_INSERTBUTTONA,
        /// <summary>
        /// TB_ADDBUTTONS and TB_INSERTBUTTON share the numbers of TB_ADDBUTTONSA and
        /// TB_INSERTBUTTONA (WM_USER + 20 and + 21); enum members may share a value.
        /// </summary>
        TB_ADDBUTTONS = WM_USER + 20,
        TB_INSERTBUTTON = WM_USER + 21,
        TB_DELETEBUTTON = WM_USER + 22,
        TB_GETBUTTON,
        TB_BUTTONCOUNT,
        TB_COMMANDTOINDEX,
        TB_SAVERESTOREA,
        TB_CUSTOMIZE,
        TB_ADDSTRINGA,
        TB_GETITEMRECT = WM_USER + 29,
        TB_BUTTONSTRUCTSIZE,
        TB_SETBUTTONSIZE,
        TB_SETBITMAPSIZE,
        TB_AUTOSIZE,
        TB_GETTOOLTIPS = WM_USER + 35,
        TB_SETTOOLTIPS,
        TB_SETPARENT,
        TB_SETROWS = WM_USER + 39,
        TB_GETROWS,
        TB_GETBITMAPFLAGS,
        TB_SETCMDID,
        TB_CHANGEBITMAP,
        TB_GETBITMAP,
        TB_GETBUTTONTEXTA,
        /// <summary>
        /// Set on its own (0x44B), so the count restarts below at TB_REPLACEBITMAP, WM_USER + 46
        /// (0x42E).
        /// </summary>
        TB_GETBUTTONTEXTW = WM_USER + 75,
        TB_REPLACEBITMAP = WM_USER + 46,
        TB_SETINDENT,
        TB_SETIMAGELIST,
        TB_GETIMAGELIST,
        TB_LOADIMAGES,
        TB_GETRECT,
        TB_SETHOTIMAGELIST,
        TB_GETHOTIMAGELIST,
        TB_SETDISABLEDIMAGELIST,
        TB_GETDISABLEDIMAGELIST,
        TB_SETSTYLE,
        TB_GETSTYLE,
        TB_GETBUTTONSIZE,
        TB_SETBUTTONWIDTH,
        TB_SETMAXTEXTROWS,
        TB_GETTEXTROWS,
        TB_GETOBJECT,
        /// <summary>
        /// Follows from TB_REPLACEBITMAP's count: WM_USER + 63, which is 0x43F.
        /// </summary>
        TB_GETBUTTONINFOW,
        TB_SETBUTTONINFOW,
        TB_GETBUTTONINFOA,
        TB_SETBUTTONINFOA,
        TB_INSERTBUTTONW,
        TB_ADDBUTTONSW,
        TB_HITTEST,
        TB_SETDRAWTEXTFLAGS,
        TB_GETHOTITEM,
        TB_SETHOTITEM,
        TB_SETANCHORHIGHLIGHT,
        TB_GETANCHORHIGHLIGHT,
        /// <summary>
        /// The count restarts at WM_USER + 76 (0x44C), one past TB_GETBUTTONTEXTW.
        /// </summary>
        TB_SAVERESTOREW = WM_USER + 76,
        TB_ADDSTRINGW,
        TB_MAPACCELERATORA,
        TB_GETINSERTMARK,
        TB_SETINSERTMARK,
        TB_INSERTMARKHITTEST,
        TB_MOVEBUTTON,
        TB_GETMAXSIZE,
        TB_SETEXTENDEDSTYLE,
        TB_GETEXTENDEDSTYLE,
        TB_GETPADDING,
        TB_SETPADDING,
        TB_SETINSERTMARKCOLOR,
        TB_GETINSERTMARKCOLOR,
        /// <summary>
        /// Sit far above the rest of the range at WM_USER + 900 and + 901, so no implicit member
        /// reaches them.
        /// </summary>
        TB_GETBUTTONTOOLTIP = WM_USER + 900,
        TB_GETBUTTONICONKEY = WM_USER + 901
    }

    /// <summary>
    /// Notification codes are negative and are compared against the code of the incoming
    /// notification.
    /// </summary>
    public enum ToolBarNotifications
    {
        TTN_NEEDTEXTA = -520,
        TTN_NEEDTEXTW = -530,
        TBN_QUERYINSERT = -706,
        TBN_DROPDOWN = -710,
        TBN_HOTITEMCHANGE = -713
    }

    /// <summary>
    /// Style bits that can be combined with bitwise OR.
    /// </summary>
    public enum ToolBarStyles
    {
        TBSTYLE_BUTTON = 0, // button is a normal pushbutton (default)
        TBSTYLE_SEP = 0x1, // separator
        TBSTYLE_CHECK = 0x2, // checkbox button that stays pressed when clicked
        TBSTYLE_GROUP = 0x4, // marks the start of a group of buttons with same behavior
        /// <summary>
        /// Combined value 0x6, a check button that also starts a group.
        /// </summary>
        TBSTYLE_CHECKGROUP = (TBSTYLE_GROUP | TBSTYLE_CHECK), // normal radio-button behavior
        TBSTYLE_DROPDOWN = 0x8, // create drop-down space
        TBSTYLE_AUTOSIZE = 0x10, // automatically calculate the cx of the button
        TBSTYLE_NOPREFIX = 0x20, // if this button should not have accel prefix

        TBSTYLE_TOOLTIPS = 0x100,
        TBSTYLE_WRAPABLE = 0x200,
        TBSTYLE_ALTDRAG = 0x400,  
        TBSTYLE_FLAT = 0x800,
        TBSTYLE_LIST = 0x1000,
        TBSTYLE_CUSTOMERASE = 0x2000,
        TBSTYLE_REGISTERDROP = 0x4000,
        TBSTYLE_TRANSPARENT = 0x8000,
        /// <summary>
        /// Extended style with bit value 0x1, the same value as TBSTYLE_SEP, so it is told apart
        /// only by where it is used.
        /// </summary>
        TBSTYLE_EX_DRAWDDARROWS = 0x00000001
    }

    /// <summary>
    ///  Tooltip flags
    ///  <ul>
    ///  <li> TTF_ABSOLUTE: Indicates that the coordinates specified for the tracking position are screen coordinates. If this flag is not specified, the tracking coordinates are assumed to be client coordinates.
    ///  <li> TTF_CENTERTIP: Indicates that the tip window should be centered under the specified tool window. If this flag is not specified, the tip window is positioned near the cursor.
    ///  <li> TTF_DI_SETITEM: Indicates that the uId member of the TOOLINFO structure is a handle to a child window or will be set at a later time. 
    ///  Setting this flag prevents the tool tip control from calling the SetFocus function on the tool window when an application calls the TTM_ACTIVATE message to display the tip window.       
    ///  <li> TTF_RTLREADING: Indicates that the text will be displayed in the opposite direction to the text in the parent window. 
    ///  <li> TTF_SUBCLASS: Indicates that the tool tip control should subclass the tool's window to intercept messages, such as WM_MOUSEMOVE.
    ///  <li> TTF_TRACK: Indicates that the tool tip control should position itself at the coordinates that are specified by the application as a result of a TTN_GETDISPINFO notification. See Remarks for more information about how to use this value.
    ///  <li> TTF_TRANSPARENT: Indicates that the tool tip control will receive mouse messages that are intended for the tool that is identified by the structure. The coordinates of the messages are relative to the upper-left corner of the client area of the tool.
    ///  </ul>
    /// </summary>
    public enum ToolTipFlags
    {
        TTF_CENTERTIP = 0x0002,
        TTF_RTLREADING = 0x0004,
        TTF_SUBCLASS = 0x0010,
        TTF_TRACK = 0x0020,
        TTF_ABSOLUTE = 0x0080,
        TTF_TRANSPARENT = 0x0100,
        TTF_DI_SETITEM = 0x8000
    }

    /// <summary>
    /// Tooltip message numbers, based on the WM_USER value shared with ToolBarMessages.
    /// </summary>
    public enum ToolTipMessage
    {
        TTM_ACTIVATE = ((int)ToolBarMessages.WM_USER + 1),
        TTM_ADDTOOL = ((int)ToolBarMessages.WM_USER + 4),
        /// <summary>
        /// The plain name and the A form share one number; the W form has its own.
        /// </summary>
        TTM_ADDTOOLA = ((int)ToolBarMessages.WM_USER + 4),
        TTM_ADDTOOLW = ((int)ToolBarMessages.WM_USER + 50),
        TTM_ADJUSTRECT = ((int)ToolBarMessages.WM_USER + 31),
        TTM_DELTOOL = ((int)ToolBarMessages.WM_USER + 5),
        TTM_DELTOOLA = ((int)ToolBarMessages.WM_USER + 5),
        TTM_DELTOOLW = ((int)ToolBarMessages.WM_USER + 51),
        TTM_ENUMTOOLS = ((int)ToolBarMessages.WM_USER + 14),
        TTM_ENUMTOOLSA = ((int)ToolBarMessages.WM_USER + 14),
        TTM_ENUMTOOLSW = ((int)ToolBarMessages.WM_USER + 58),
        TTM_GETCURRENTTOOL = ((int)ToolBarMessages.WM_USER + 15),
        TTM_GETCURRENTTOOLA = ((int)ToolBarMessages.WM_USER + 15),
        TTM_GETCURRENTTOOLW = ((int)ToolBarMessages.WM_USER + 59),
        TTM_GETDELAYTIME = ((int)ToolBarMessages.WM_USER + 21),
        TTM_GETTEXT = ((int)ToolBarMessages.WM_USER + 11),
        TTM_GETTEXTA = ((int)ToolBarMessages.WM_USER + 11),
        TTM_GETTEXTW = ((int)ToolBarMessages.WM_USER + 56),
        TTM_GETTIPBKCOLOR = ((int)ToolBarMessages.WM_USER + 22),
        TTM_GETTIPTEXTCOLOR = ((int)ToolBarMessages.WM_USER + 23),
        TTM_GETTOOLINFO = ((int)ToolBarMessages.WM_USER + 8),
        TTM_GETTOOLINFOA = ((int)ToolBarMessages.WM_USER + 8),
        TTM_GETTOOLINFOW = ((int)ToolBarMessages.WM_USER + 53),
        TTM_HITTEST = ((int)ToolBarMessages.WM_USER + 10),
        TTM_HITTESTA = ((int)ToolBarMessages.WM_USER + 10),
        TTM_HITTESTW = ((int)ToolBarMessages.WM_USER + 55),
        TTM_NEWTOOLRECT = ((int)ToolBarMessages.WM_USER + 6),
        TTM_NEWTOOLRECTA = ((int)ToolBarMessages.WM_USER + 6),
        TTM_NEWTOOLRECTW = ((int)ToolBarMessages.WM_USER + 52),
        TTM_POP = ((int)ToolBarMessages.WM_USER + 28),
        TTM_RELAYEVENT = ((int)ToolBarMessages.WM_USER + 7),
        TTM_SETDELAYTIME = ((int)ToolBarMessages.WM_USER + 3),
        TTM_SETMAXTIPWIDTH = ((int)ToolBarMessages.WM_USER + 24),
        TTM_SETTIPBKCOLOR = ((int)ToolBarMessages.WM_USER + 19),
        TTM_SETTIPTEXTCOLOR = ((int)ToolBarMessages.WM_USER + 20),
        TTM_SETTITLE = ((int)ToolBarMessages.WM_USER + 32),
        TTM_SETTITLEA = ((int)ToolBarMessages.WM_USER + 32),
        TTM_SETTITLEW = ((int)ToolBarMessages.WM_USER + 33),
        TTM_SETTOOLINFO = ((int)ToolBarMessages.WM_USER + 9),
        TTM_SETTOOLINFOA = ((int)ToolBarMessages.WM_USER + 9),
        TTM_SETTOOLINFOW = ((int)ToolBarMessages.WM_USER + 54),
        TTM_TRACKACTIVATE = ((int)ToolBarMessages.WM_USER + 17),
        TTM_TRACKPOSITION = ((int)ToolBarMessages.WM_USER + 18),
        TTM_UPDATE = ((int)ToolBarMessages.WM_USER + 29),
        TTM_UPDATETIPTEXT = ((int)ToolBarMessages.WM_USER + 12),
        TTM_UPDATETIPTEXTA = ((int)ToolBarMessages.WM_USER + 12),
        TTM_UPDATETIPTEXTW = ((int)ToolBarMessages.WM_USER + 57),
        TTM_WINDOWFROMPOINT = ((int)ToolBarMessages.WM_USER + 16)
    }

    /// <summary>
    /// Trackbar part identifiers, numbered from 1.
    /// </summary>
    public enum TrackBarItemSpec
    {
        TBCD_TICS = 1,
        TBCD_THUMB = 2,
        TBCD_CHANNEL = 3
    }

    /// <summary>
    /// Which thumb is selected; Tracker2 matters only with the Range style.
    /// </summary>
    public enum TrackbarSelection
    {
        None = 0,
        Tracker1 = 1,
        Tracker2 = 2
    }

    /// <summary>
    /// Value uses a single thumb; Range uses two to bound an interval.
    /// </summary>
    public enum TrackbarStyle
    {
        Value = 0,
        Range = 1 
    }

    /// <summary>
    /// Based on uint because TME_CANCEL sets the top bit, 0x80000000, which does not fit in a
    /// positive int.
    /// </summary>
    public enum TrackerEventFlags : uint
    {
        TME_HOVER = 0x00000001,
        TME_LEAVE = 0x00000002,
        TME_QUERY = 0x40000000,
        TME_CANCEL = 0x80000000
    }

    /// <summary>
    /// Tree-view messages, each an offset from TVM_FIRST (0x1100); TVM_EXPAND, for example, is
    /// 0x1102.
    /// </summary>
    public enum TreeViewMessages
    {
        TVM_FIRST = 0x1100,
        TVM_EXPAND = (TVM_FIRST + 2),
        TVM_GETITEMRECT = (TVM_FIRST + 4),
        TVM_GETCOUNT = (TVM_FIRST + 5),
        TVM_GETINDENT = (TVM_FIRST + 6),
        TVM_SETINDENT = (TVM_FIRST + 7),
        TVM_GETIMAGELIST = (TVM_FIRST + 8),
        TVM_SETIMAGELIST = (TVM_FIRST + 9),
        TVM_GETNEXTITEM = (TVM_FIRST + 10),
        TVM_SELECTITEM = (TVM_FIRST + 11)
    }

    /// <summary>
    /// Flags for layered window updates that can be combined bitwise.
    /// </summary>
    public enum UpdateLayeredWindowsFlags
    {
        ULW_COLORKEY = 0x00000001,
        ULW_ALPHA = 0x00000002, 
        ULW_OPAQUE = 0x00000004
    }
}
