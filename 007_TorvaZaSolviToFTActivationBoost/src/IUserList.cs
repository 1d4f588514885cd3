using System.Collections.Generic;

namespace TorvaZa.SolviTo.FTActivationBoost
{
    /// <summary>
    /// The users (SIDs of the loaded user hives) on the box.
    /// </summary>
    interface IUserList
    {
        List<string> All();
        List<string> AllExcept(string skipUser);
    }
}
