// Stand-ins for what the program's build tools inject: the table of its hidden strings and its
// runtime guard. No string is decoded here: Get hands back the id's own number as text.
using System.Globalization;

public static class StringTable
{
    public static void Initialize()
    {
    }

    public static string Get(int id)
    {
        return id.ToString(CultureInfo.InvariantCulture);
    }
}

public static class RuntimeGuard
{
    public static void Initialize()
    {
    }
}
