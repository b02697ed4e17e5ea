/*
 * Declares History, an empty class in the Utils namespace.
 */
namespace wEditor.Utils
{
    public class History
    {
    }


}
