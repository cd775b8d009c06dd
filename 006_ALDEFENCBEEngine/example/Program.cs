/*
 * Builds the sample R717/R744 cascade exchanger from ExampleData for a load given in kW on the
 * command line (100 kW if none) and rates it. It then prints the failure message, or every output
 * value, each channel step's MTD and required area, and any warnings.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using ALDEFEN.CBEEngine.STEPWISE;

namespace ALDEFEN.CBEEngine.Example
{
    /// <summary>Rates the sample cascade exchanger (R717 / R744, 100 kW unless given) and prints its outputs.</summary>
    public static class Program
    {
        public static int Main(string[] args)
        {
            // The argument is in kW and the invariant culture expects a dot as the decimal mark,
            // so "75.5" gives 75500 W.
            double dblLoad = args.Length > 0 ? double.Parse(args[0], CultureInfo.InvariantCulture) * 1000.0 : 100000.0;
            clsCascade objCascade = ExampleData.Cascade(dblLoad);
            objCascade.CalculateRating();
            // An empty output dictionary counts as a failed rating and gives exit code 1.
            if (objCascade.OutputCascade.Count == 0)
            {
                Console.WriteLine("Rating failed: " + (objCascade.CMessage == null ? "" : objCascade.CMessage.DetailedInformation));
                return 1;
            }
            Console.WriteLine("Cascade R717 (evaporating -10 C) / R744 (condensing -5 C), " + (dblLoad / 1000).ToString("F1", CultureInfo.InvariantCulture) + " kW");
            foreach (KeyValuePair<string, double> kv in objCascade.OutputCascade)
                Console.WriteLine("  {0,-36} {1,14}", kv.Key, kv.Value.ToString("G6", CultureInfo.InvariantCulture));
            int i = 0;
            foreach (ChannelStep step in objCascade.CascadeTopology.ChannelSteps)
                Console.WriteLine("  step {0,2}: MTD {1,7:F3} K, area required {2,8:F4} m2", ++i, step.LMTD, step.AreaRequired);
            foreach (var w in objCascade.CascadeWarnings) Console.WriteLine("  warning: " + w.WarningTextBody);
            return 0;
        }
    }
}
