// Stand-in for the outside licensing library JaldaRel.Licensing.Wrapper (Lib4Team): only the members
// Plug2Sync calls. The trial stays in force: the first start is recorded once in the user's application
// data, GetRest counts the days left from it and goes negative after nTrialPeriod days, it never answers
// 0 (activated), and Activate always refuses. The windows are plain message boxes with what they were given.
using System;
using System.Globalization;
using System.IO;
using System.Windows.Forms;

namespace JaldaRel.Licensing.Wrapper
{
    public enum eLicMode
    {
        lmKeyRegistry
    }

    public class CLib4TeamInitParams
    {
        public int hLogoAbout;
        public int hLogo;
        public int hMainIcon;
        public string strLegalCopyright;
        public string strFileDescription;
        public string strComments;
        public string strProductURL;
        public eLicMode eLicMode;
        public int nTrialPeriod;
        public bool bCheckDomain;
        public bool bQuet;
        public string strLanguage;
    }

    public class CLib4Team
    {
        private const string DateFormat = "yyyy-MM-dd";
        private CLib4TeamInitParams initParams = new CLib4TeamInitParams();
        private string applicationPath = "";

        public void InitParams(CLib4TeamInitParams initParams, string applicationPath)
        {
            this.initParams = initParams;
            this.applicationPath = applicationPath;
        }

        /// <summary>Takes the filled parameters and records the first start if there is none yet. 0 = done.</summary>
        public int InitNET(CLib4TeamInitParams initParams)
        {
            this.initParams = initParams;
            FirstStart();
            return 0;
        }

        /// <summary>Shows the days left unless the program asked to start quiet (bQuet).</summary>
        public void InitComplete()
        {
            if (!initParams.bQuet)
                MessageBox.Show(string.Format("Trial version: {0} day(s) left.", GetRest()), ProductName);
        }

        /// <summary>Days of the trial left (1..nTrialPeriod), negative once it is over; never 0 (activated).</summary>
        public int GetRest()
        {
            int rest = initParams.nTrialPeriod - Math.Max(0, (DateTime.Today - FirstStart()).Days);
            return rest > 0 ? rest : rest - 1;
        }

        /// <summary>No activation is possible with this stand-in: it says so and refuses.</summary>
        public bool Activate()
        {
            MessageBox.Show("Activation is not available in this build. The trial version stays in force.", ProductName);
            return false;
        }

        public void ShowAbout()
        {
            MessageBox.Show(string.Join(Environment.NewLine, ProductName, initParams.strFileDescription, initParams.strComments,
                initParams.strLegalCopyright, initParams.strProductURL), "About " + ProductName);
        }

        public void ShowContextHelp(string topic)
        {
            MessageBox.Show(string.Format("Help topic: {0}{1}{2}", topic, Environment.NewLine, initParams.strProductURL), ProductName + " Help");
        }

        public void ReportProblem()
        {
            MessageBox.Show(string.Format("To report a problem, please visit:{0}{1}", Environment.NewLine, initParams.strProductURL), ProductName);
        }

        public void ShowTrialOver()
        {
            MessageBox.Show(string.Format("The trial period of {0} days is over.{1}{2}", initParams.nTrialPeriod, Environment.NewLine,
                initParams.strProductURL), ProductName);
        }

        private string ProductName
        {
            get { return Path.GetFileNameWithoutExtension(applicationPath); }
        }

        /// <summary>
        /// The day of the first start, from ApplicationData/JaldaRel.Licensing/[product].trial; written once when
        /// missing. A record that cannot be read or written counts as a trial long over.
        /// </summary>
        private DateTime FirstStart()
        {
            try
            {
                string folder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "JaldaRel.Licensing");
                string file = Path.Combine(folder, ProductName + ".trial");
                if (!File.Exists(file))
                {
                    Directory.CreateDirectory(folder);
                    File.WriteAllText(file, DateTime.Today.ToString(DateFormat, CultureInfo.InvariantCulture));
                }
                return DateTime.ParseExact(File.ReadAllText(file).Trim(), DateFormat, CultureInfo.InvariantCulture);
            }
            catch (Exception)
            {
                return DateTime.MinValue;
            }
        }
    }
}
