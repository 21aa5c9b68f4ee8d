/*
 * Field positions within one '^'-separated script entry.
 */
namespace DirectController
{
    public enum Message : int
    {
        CommonToken = 0,
        Exchange = 1,
        Market = 2,
        ScriptCode = 3
    } 
}
