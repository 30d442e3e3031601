/*
 * Declares the known protocol versions; CurrentVersion refers to Version2, and none of the three
 * fields is readonly.
 */
using System;

namespace StrategyRunner
{
    public static class ProtocolInfo
    { 
        public static Version Version1 = new Version(2013,01,1);
        public static Version Version2 = new Version(2013, 01, 2);

        public static Version CurrentVersion = Version2;
    }
}
