// Stand-in for the quameVik.Android library that the program's maker ships apart:
// the service's domain setting, which nothing here reads, and the user class that is only passed on.
namespace quameVik.Android
{
    public static class AirSetting
    {
        public static void LoadDomainName(bool reload)
        {
        }
    }

    public class AirUser
    {
    }
}
