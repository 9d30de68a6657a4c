/*
 * Holds a process-wide flag, on by default, gating debug console output.
 */
namespace Sydelin
{
    public static class Globals
    {
        public static bool DebugOn = true;
    }
}
