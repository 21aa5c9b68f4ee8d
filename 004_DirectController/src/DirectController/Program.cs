/*
 * Entry point: builds a BSEStartup and runs its StartProcess once.
 */
namespace DirectController
{
    class Program
    {
        static void Main(string[] args)
        {
            BSEStartup obj = new BSEStartup();
            obj.StartProcess();
        }
    }
}
