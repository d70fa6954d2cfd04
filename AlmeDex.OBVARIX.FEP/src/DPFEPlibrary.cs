using System;

namespace AlmeDex.OBVARIX.FEP
{
    public class DPFEPlibrary
    {
       // property to hold Major portion of numeric revision number
       public static int FepMajorPart=1;

       // property to hold Minor portion of numeric revision number
       public static int FepMinorPart=1;

       // property to hold Build portion of numeric revision number
       public static int FepBuildPart=1;

       // property to hold Revision portion of numeric revision number
       public static Int32 FepRevisionPart=0;

       // property to hold min version required to talk to new style fep tables
       public static int MinVerNewCreateTablesRetVal=10016;

       // max version number can be at most 999.99.99.99
       //
       // return string version
       public static string GetVersion()
       {
          // Unlike the number form, this text includes the revision part.
          return
             DPFEPlibrary.FepMajorPart.ToString() + "." +
             DPFEPlibrary.FepMinorPart.ToString() + "." +
             DPFEPlibrary.FepBuildPart.ToString() + "." +
             DPFEPlibrary.FepRevisionPart.ToString();
       }

       // return number version
       public static int GetVersionNumber()
       {
       // Revision part is left out of the number. For 1.1.1 this gives 10000 + 100 + 1 = 10101, at
       // least the 10016 minimum for new tables. Minor or build above 99 would spill into the next
       // part.
       return DPFEPlibrary.FepMajorPart * 10000 +
              DPFEPlibrary.FepMinorPart * 100 +
              DPFEPlibrary.FepBuildPart;
       }
    }
}
