using System;
using System.Globalization;
using System.Resources;
using ELDENIA.ADK.UI.Logging;

namespace ELDENIA.Arena.UI.Visualization
{
    /// <summary>
    /// Makes the task list items of design validation from message IDs of the ValidationMessages
    /// table (the digit at the end of an ID is the number of its arguments).
    /// </summary>
    public static class ValidationHelper
    {
        private static readonly ResourceManager s_messages =
            new ResourceManager("ELDENIA.Arena.UI.Visualization.ValidationMessages", typeof(ValidationHelper).Assembly);

        public static TaskListItemBase CreateWarning(ELDENIA.ADK.UI.Navigation.NavigationInfo navigationInfo, string messageID, params string[] args)
        {
            return new ValidationTaskListItem(GetMessage(messageID, args), false, navigationInfo);
        }

        public static TaskListItemBase CreateError(ELDENIA.ADK.UI.Navigation.NavigationInfo navigationInfo, string messageID, params string[] args)
        {
            return new ValidationTaskListItem(GetMessage(messageID, args), true, navigationInfo);
        }

        public static string GetMessage(string messageID, string[] args)
        {
            string format = s_messages.GetString(messageID, CultureInfo.CurrentUICulture);
            if (format == null)
                return messageID;
            return args == null || args.Length == 0 ? format : string.Format(format, args);
        }
    }
}
