// Part of the stand-in for the numeric edit control: the setting types that the designer code names.
using System;

namespace C1.Win.C1Input
{
    /// <summary>
    /// Value lists for the input control's format, mask, parse, validation and key settings. In the
    /// Flags types, each All value is the sum of the flags listed before it.
    /// </summary>
    public enum FormatTypeEnum { DefaultFormat, UseEvent, CustomFormat, GeneralNumber, Currency, FixedPoint, StandardNumber, Percent, Scientific, Integer, Hexadecimal, YesNo, TrueFalse, OnOff, GeneralDate, LongDate, MediumDate, ShortDate, LongTime, MediumTime, ShortTime, DateTime }
    [Flags] public enum FormatInfoInheritFlags { None = 0, FormatType = 1, CustomFormat = 2, NullText = 4, EmptyAsNull = 8, TrimStart = 16, TrimEnd = 32, All = 63 }
    [Flags] public enum DropDownControlButtonFlags { None = 0, UpDown = 1, DropDown = 2, Modal = 4 }
    public enum DropDownFormAlignmentEnum { Default, Left, Center, Right }
    public enum InitialSelectionEnum { Default, SelectAll, CaretAtStart, CaretAtEnd }
    [Flags] public enum MaskInfoInheritFlags { None = 0, CaseSensitive = 1, EmptyAsNull = 2, ErrorMessage = 4, PromptChar = 8, ShowLiterals = 16, StoredEmptyChar = 32, AutoTabWhenFilled = 64, SkipOptional = 128, All = 255 }
    public enum ShowLiteralsEnum { DoNotShow, FreeFormatEntry, WhileEntering }
    [Flags] public enum ParseInfoInheritFlags { None = 0, FormatType = 1, CustomFormat = 2, NullText = 4, EmptyAsNull = 8, TrimStart = 16, TrimEnd = 32, CaseSensitive = 64, NumberStyle = 128, ErrorMessage = 256, All = 511 }
    [Flags] public enum NumberStyleFlags { None = 0, AllowLeadingWhite = 1, AllowTrailingWhite = 2, AllowLeadingSign = 4, AllowTrailingSign = 8, AllowParentheses = 16, AllowDecimalPoint = 32, AllowThousands = 64, AllowExponent = 128, AllowCurrencySymbol = 256, AllowHexSpecifier = 512 }
    [Flags] public enum PostValidationInheritFlags { None = 0, CaseSensitive = 1, ErrorMessage = 2, All = 3 }
    public enum PostValidationTypeEnum { ValuesAndIntervals, PostValidatingEvent }
    [Flags] public enum PreValidationInheritFlags { None = 0, CaseSensitive = 1, ErrorMessage = 2, TrimStart = 4, TrimEnd = 8, All = 15 }
    public enum PreValidationTypeEnum { ExactList, Wildcards, RegexPattern, PreValidatingEvent }
    [Flags] public enum RegexOptionFlags { None = 0, IgnoreCase = 1, Multiline = 2, ExplicitCapture = 4, Singleline = 16, IgnorePatternWhitespace = 32 }
    public enum VerticalAlignEnum { Top, Middle, Bottom }
    [Flags] public enum NumericInputKeyFlags { None = 0, F9 = 1, Minus = 2, Plus = 4, Decimal = 8, X = 16, Up = 32, Down = 64, Default = 232 }
}
