// Stand-in for the third-party numeric edit control (C1.Win.C1Input.C1NumericEdit) over a standard TextBox: the text
// holds the number; Value reads and writes it as the DataType (Double unless set). The formatting, mask, validation and
// calculator settings that the designer code sets are kept and not used.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;

namespace C1.Win.C1Input
{
    public class C1NumericEdit : TextBox, ISupportInitialize
    {
        public C1NumericEdit()
        {
            DataType = typeof(double);
            TextAlign = HorizontalAlignment.Right;
        }

        /// <summary>The number shown; DBNull when the text is empty and EmptyAsNull is set.</summary>
        [Browsable(false)]
        public object Value
        {
            get
            {
                string t = Text.Trim();
                if (t.Length == 0) return EmptyAsNull ? (object)DBNull.Value : Convert.ChangeType(0, DataType ?? typeof(double));
                double d;
                // Text that does not parse gives ErrorInfo.ValueOnError, or zero of DataType, with
                // no error message or beep, even where ErrorInfo asks for them, unlike the library
                // control, which reports the error.
                if (!double.TryParse(t, NumberStyles.Float | NumberStyles.AllowThousands, CultureInfo.CurrentCulture, out d))
                    return ErrorInfo.ValueOnError ?? Convert.ChangeType(0, DataType ?? typeof(double));
                return Convert.ChangeType(d, DataType ?? typeof(double));
            }
            set
            {
                if (value == null || value is DBNull) { Text = ""; return; }
                Text = Convert.ToDouble(value, CultureInfo.InvariantCulture).ToString(CultureInfo.CurrentCulture);
            }
        }

        /// <summary>Commits the typed text: a number is shown again as the value, other text is left for Value to handle.</summary>
        public void UpdateValueWithCurrentText()
        {
            double d;
            if (double.TryParse(Text.Trim(), NumberStyles.Float | NumberStyles.AllowThousands, CultureInfo.CurrentCulture, out d))
                Value = d;
        }

        public Type DataType { get; set; }
        public object Increment { get; set; }
        public object Minimum { get; set; }
        public object Maximum { get; set; }
        public bool AcceptsEscape { get; set; }
        public bool CaseSensitive { get; set; }
        public bool CopyWithLiterals { get; set; }
        public int Culture { get; set; }
        public string CustomFormat { get; set; }
        public string EditMask { get; set; }
        public bool EmptyAsNull { get; set; }
        public FormatTypeEnum FormatType { get; set; }
        public int GapHeight { get; set; }
        public InitialSelectionEnum InitialSelection { get; set; }
        public string NullText { get; set; }
        public NumericInputKeyFlags NumericInputKeys { get; set; }
        public bool ShowFocusRectangle { get; set; }
        public bool TrimEnd { get; set; }
        public bool TrimStart { get; set; }
        public bool UserCultureOverride { get; set; }
        public VerticalAlignEnum VerticalAlign { get; set; }
        public DropDownControlButtonFlags VisibleButtons { get; set; }
        public DropDownFormAlignmentEnum DropDownFormAlign { get; set; }
        public CalculatorSettings Calculator { get; } = new CalculatorSettings();
        /// <summary>
        /// DisplayFormat and EditFormat are only stored, so the text always shows the number in the
        /// current culture's default format, whereas the library control formats the text with
        /// these settings.
        /// </summary>
        public FormatInfo DisplayFormat { get; } = new FormatInfo();
        public FormatInfo EditFormat { get; } = new FormatInfo();
        public ErrorInfoSettings ErrorInfo { get; } = new ErrorInfoSettings();
        public MaskInfoSettings MaskInfo { get; } = new MaskInfoSettings();
        public ParseInfoSettings ParseInfo { get; } = new ParseInfoSettings();
        public PostValidationSettings PostValidation { get; } = new PostValidationSettings();
        public PreValidationSettings PreValidation { get; } = new PreValidationSettings();

        /// <summary>
        /// BeginInit and EndInit do nothing in this stub, so each property that the designer code
        /// sets takes effect at once.
        /// </summary>
        public void BeginInit() { }
        public void EndInit() { }
    }

    public class UIStringsSettings { public string[] Content { get; set; } }

    public class CalculatorSettings
    {
        public string AccessibleDescription { get; set; }
        public string AccessibleName { get; set; }
        public Image BackgroundImage { get; set; }
        public FlatStyle ButtonFlatStyle { get; set; }
        public string DisplayFormat { get; set; }
        public Font Font { get; set; }
        public bool FormatOnClose { get; set; }
        public RightToLeft RightToLeft { get; set; }
        public string StoredFormat { get; set; }
        public UIStringsSettings UIStrings { get; } = new UIStringsSettings();
    }

    public class FormatInfo
    {
        public string CustomFormat { get; set; }
        public FormatTypeEnum FormatType { get; set; }
        public FormatInfoInheritFlags Inherit { get; set; }
        public string NullText { get; set; }
        public bool TrimEnd { get; set; }
        public bool TrimStart { get; set; }
    }

    public class ErrorInfoSettings
    {
        public bool BeepOnError { get; set; }
        public string ErrorMessage { get; set; }
        public string ErrorMessageCaption { get; set; }
        public bool ShowErrorMessage { get; set; }
        public object ValueOnError { get; set; }
    }

    public class MaskInfoSettings
    {
        public bool AutoTabWhenFilled { get; set; }
        public bool CaseSensitive { get; set; }
        public bool CopyWithLiterals { get; set; }
        public string EditMask { get; set; }
        public bool EmptyAsNull { get; set; }
        public string ErrorMessage { get; set; }
        public MaskInfoInheritFlags Inherit { get; set; }
        public char PromptChar { get; set; }
        public ShowLiteralsEnum ShowLiterals { get; set; }
        public char StoredEmptyChar { get; set; }
    }

    public class ParseInfoSettings
    {
        public bool CaseSensitive { get; set; }
        public string CustomFormat { get; set; }
        public bool EmptyAsNull { get; set; }
        public string ErrorMessage { get; set; }
        public FormatTypeEnum FormatType { get; set; }
        public ParseInfoInheritFlags Inherit { get; set; }
        public string NullText { get; set; }
        public NumberStyleFlags NumberStyle { get; set; }
        public bool TrimEnd { get; set; }
        public bool TrimStart { get; set; }
    }

    public class PostValidationSettings
    {
        public bool CaseSensitive { get; set; }
        public string ErrorMessage { get; set; }
        public PostValidationInheritFlags Inherit { get; set; }
        public PostValidationTypeEnum Validation { get; set; }
        public Array Values { get; set; }
        public Array ValuesExcluded { get; set; }
    }

    public class PreValidationSettings
    {
        public bool CaseSensitive { get; set; }
        public string ErrorMessage { get; set; }
        public PreValidationInheritFlags Inherit { get; set; }
        public string ItemSeparator { get; set; }
        public string PatternString { get; set; }
        public RegexOptionFlags RegexOptions { get; set; }
        public bool TrimEnd { get; set; }
        public bool TrimStart { get; set; }
        public PreValidationTypeEnum Validation { get; set; }
    }
}
