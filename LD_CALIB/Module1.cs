using System;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Text;
using System.Threading;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace LD_CALIB;

[StandardModule]
internal static class Module1
{
    // ====== Service/Driver/Debugging conditional compilation constant ======
    public const bool compileService = true; // True:Service, False:Driver

    public const string CHR_ERROR = "_ERR_";

    // ====== TEST & CALIBRATION LIST =====
    public static string pModellist_ini = null;

    // ====== MODEL INI FILE =====
    public static string pModel_ini = null;

    public static string pErrorCode;
    public static string pErrorCmmt;

    // ===== FILE: END.CSV =====
    // Contents: "OK" or "PASS" or "ERR"
    // For Calibration: "OK" or "ERR" with optional CODE and general comment
    public static string pEND_CSV = null;
    public enum eEND_CSV
    {
        nERR = -1,
        nNONE = 0,
        nIDLE = 1,
        nOK = 2,    // "OK" or "ERR" with CODE and COMMENT
        nPASS = 3   // productopn check => PASS
    }
    // =========================

    public static bool pLVMode = false;

    public enum eSensorColor
    {
        nRed = 1,
        nGreen = 2,
        nBlue = 7
    }

    /// <summary>
    /// VBByRefStr passes each string by reference so the API can fill lpReturnedString in place,
    /// which is why the buffer must be presized before the call.
    /// </summary>
    [DllImport("Kernel32.dll", EntryPoint = "GetPrivateProfileStringA", CharSet = CharSet.Ansi, ExactSpelling = true, SetLastError = true)]
    public static extern int GetPrivateProfileString([MarshalAs(UnmanagedType.VBByRefStr)] ref string lpAppName, [MarshalAs(UnmanagedType.VBByRefStr)] ref string lpKeyName, [MarshalAs(UnmanagedType.VBByRefStr)] ref string lpDefault, [MarshalAs(UnmanagedType.VBByRefStr)] ref string lpReturnedString, int nSize, [MarshalAs(UnmanagedType.VBByRefStr)] ref string lpFileName);

    [DllImport("Kernel32.dll", EntryPoint = "WritePrivateProfileStringA", CharSet = CharSet.Ansi, ExactSpelling = true, SetLastError = true)]
    public static extern int WritePrivateProfileString([MarshalAs(UnmanagedType.VBByRefStr)] ref string lpAppName, [MarshalAs(UnmanagedType.VBByRefStr)] ref string lpKeyName, [MarshalAs(UnmanagedType.VBByRefStr)] ref string lpString, [MarshalAs(UnmanagedType.VBByRefStr)] ref string lpFileName);

    // Read string value from match KEY in ini-file
    // if value doesn't exist, return the CHR_ERROR
    public static string GetMyIniParam(string fname, string mSection, string mKey)
    {
        string cR;
        int nSize;

        cR = new string(' ', 256);
        nSize = 0;

        // Delete double-quote
        fname = fname.Replace("\"", "");

        string defVal = CHR_ERROR;
        // The return value is the count of characters copied, so Left trims the space padding. A
        // missing key copies the default, so callers see CHR_ERROR. The 256-char buffer caps
        // values at 255 characters.
        nSize = Module1.GetPrivateProfileString(ref mSection, ref mKey, ref defVal, ref cR, cR.Length, ref fname);
        return Strings.Left(cR, nSize);
    }

    // Write string value for match KEY in ini-file
    // if no error, return blank
    public static string SetMyIniParam(string fname, string mSection, string mKey, string mData)
    {
        if (mKey != "")
        {
            // Delete double-quote
            fname = fname.Replace("\"", "");

            if (Module1.WritePrivateProfileString(ref mSection, ref mKey, ref mData, ref fname) == 0)
            {
                return CHR_ERROR;
            }
            else
                return "";
        }
        return CHR_ERROR;
    }

    // Read from INIFILE with serial number
    // StartNum  Start number, if ommited, default 1
    public static string[] GetMyIniKeyNum(string fname, string mSection, string mKeyHeader, int StartNum = 1)
    {
        string[] result;
        int nSize;
        string cR;
        string mKey = "";
        string tmpFname;

        cR = new string(' ', 256);
        result = new string[1];

        try
        {
            // Delete double-quote
            fname = fname.Replace("\"", "");

            // Keys are read as mKeyHeader plus a number, stopping at the first missing number or
            // after 1000. For example, with StartNum 1 and keys Port1 and Port2 present, the
            // result has 2 entries.
            for (int j = StartNum;j <= 1000;j++) // As integer, start at StartNum
            {
                mKey = mKeyHeader + Conversions.ToString(j);
                tmpFname = fname;
                string defVal = CHR_ERROR;
                nSize = Module1.GetPrivateProfileString(ref mSection, ref mKey, ref defVal, ref cR, cR.Length, ref tmpFname);

                string tmpResult = Strings.Left(cR, nSize);
                if (tmpResult == CHR_ERROR) // If wrong key then break, then REDIM for j-1  
                {
                    // The first key is absent: the result is the error marker alone.
                    if (j == StartNum)
                    {
                        result[0] = CHR_ERROR;
                        return result;
                    }
                    else
                        break;
                }
                else
                {
                    // The array grows by one for each key found, so its index is always j minus
                    // StartNum.
                    result = (string[])Utils.CopyArray(result, new string[j + 1 - StartNum]);
                    result[j - StartNum] = tmpResult;
                }
            }
        }
        catch (Exception ex)
        {
            result[0] = CHR_ERROR;
            return result;
        }

        return result;
    }

    // Main subroutine for application start-up
    [STAThread]
    public static void Main()
    {
        // The named mutex is shared across sessions of the same desktop, and WaitOne(0) returns at
        // once, so a second copy exits instead of blocking.
        Mutex mtx = new Mutex(false, "LD_CALIB");

        if(mtx.WaitOne(0, false) == false)
        {
            Interaction.MsgBox("LD_CALIB.exe is already running!!", MsgBoxStyle.Critical, "Error Information");
            return;
        }

        Application.Run(new formMain()); // It shows main dialog box
        // The mutex is released on the same thread that acquired it, after the main form closes.
        mtx.ReleaseMutex();
    }

    /// <summary>
    /// waitTime is in seconds. The loop keeps the UI responsive but spins the CPU, and event
    /// handlers can run re-entrantly during the wait. Zero or negative values return after one
    /// DoEvents pass.
    /// </summary>
    public static void waitloop(double waitTime)
    {
        TimeSpan ts;
        DateTime currTime;

        try
        {
            // Save current time
            currTime = DateTime.Now;

            do
            {
                // Let the system process other events.
                Application.DoEvents();

                // Calculate elapsed time and see if it's reached waitTime yet.
                ts = DateTime.Now.Subtract(currTime);
            }
            while (ts.TotalSeconds < waitTime);
        }
        catch (Exception ex)
        {
        }
    }

    // return path converted the current directory
    public static string ChangePath(string data)
    {
        string saveCurrent;

        // Only paths beginning with "." are treated as relative. Absolute or plain names are
        // returned unchanged.
        if(data.StartsWith(".") == false)
        {
            return data;
        }

        saveCurrent = My.MyProject.Computer.FileSystem.CurrentDirectory; // save current directory
        try
        {
            string curDir = My.MyProject.Application.Info.DirectoryPath;
            // Relative parts are resolved against the executable's folder, not the launch folder.
            // For example, ".\cfg\a.ini" becomes "<exe folder>\cfg\a.ini".
            My.MyProject.Computer.FileSystem.CurrentDirectory = curDir;

            string parentPath = My.MyProject.Computer.FileSystem.GetParentPath(data);
            parentPath = My.MyProject.Computer.FileSystem.GetDirectoryInfo(parentPath).FullName;
            string fileName = My.MyProject.Computer.FileSystem.GetName(data);
            return parentPath + @"\" + fileName;
        }
        catch (Exception ex)
        {
            // On any resolution failure the input is returned as given.
            return data;
        }
        finally
        {
            // The process-wide current directory is always put back, even after a failure.
            My.MyProject.Computer.FileSystem.CurrentDirectory = saveCurrent; // restore current directory
        }
    }

    // Discription: writes [OK]/[ERR]/[PASS] result or deletes the result file.
    // Input:
    //   res    - eEND_CSV.nERR: writes "ERR", code, cmmt
    //            eEND_CSV.nPASS: only write "PASS" => for checking production!
    //            eEND_CSV.nOK: writes "OK", an empty line, cmmt
    //   Clear_ - True: delete the result file
    // Uses:
    //   pEND_CSV     = String path to CSV-file
    // Returns:
    //   True if no error
    public static bool END_csv_(eEND_CSV res = eEND_CSV.nOK, string code = "", string cmmt = "", bool Clear_ = false)
    {
        try
        {
            string outData = "";

            // Check folder existence for pEND_CSV file
            // if not, create it!
            if (My.MyProject.Computer.FileSystem.DirectoryExists(My.MyProject.Computer.FileSystem.GetParentPath(pEND_CSV)) == false)
            {
                // The folder is created even when only clearing, so a later write cannot fail on a
                // missing directory.
                My.MyProject.Computer.FileSystem.CreateDirectory(My.MyProject.Computer.FileSystem.GetParentPath(pEND_CSV));
            }

            // Delete file when Clear_ = True
            if (Clear_ == true)
            {
                if (My.MyProject.Computer.FileSystem.FileExists(pEND_CSV))
                {
                    // A missing file on clear still counts as success.
                    My.MyProject.Computer.FileSystem.DeleteFile(pEND_CSV);
                }
                return true;
            }

            switch (res)
            {
                case eEND_CSV.nERR:
                    {
                        // The layout is result line, code line, comment line.
                        outData = "\"ERR\"\r\n" + code + "\r\n" + cmmt;
                        break;
                    }
                case eEND_CSV.nOK:
                    {
                        // The empty line keeps the comment on the third line, the same as the ERR
                        // layout.
                        outData = "\"OK\"\r\n\r\n" + cmmt;
                        break;
                    }
                case eEND_CSV.nPASS:
                    {
                        outData = "\"PASS\"";
                        break;
                    }
                default:
                    {
                        // nNONE and nIDLE write nothing and report failure.
                        return false;
                    }
            }
            // The file is overwritten, not appended, in the system ANSI code page.
            My.MyProject.Computer.FileSystem.WriteAllText(pEND_CSV, outData, false, Encoding.Default);
            return true;
        }
        catch (Exception ex)
        {
            return false;
        }
    }

    // Get all COM ports list as array
    public static string[] getCOMMLIST()
    {
        string[] result;

        try
        {
            int i = 0;
            // The result always has at least one element. With no ports, or on error, it is a
            // single empty string.
            result = new string[1];
            result[0] = "";

            foreach (string sp in My.MyProject.Computer.Ports.SerialPortNames)
            {
                result = (string[])Utils.CopyArray(result, new string[i + 1]);
                result[i] = sp;
                i++;
            }
        }
        catch (Exception ex)
        {
            result = new string[1];
            result[0] = "";
        }
        return result;
    }
}
