namespace TorvaZa.SolviTo.FTActivationBoost
{
    /// <summary>
    /// FlexNet borrow and return, done by the crutch DLL.
    /// </summary>
    public interface ICrutch
    {
        void Borrow(string feature, string version, string serialNumber, string userName, string dateString, int days, int hours, string flexPath);
        void Return(string feature, string flexPath, string version, string serialNumber, string userName);
    }
}
