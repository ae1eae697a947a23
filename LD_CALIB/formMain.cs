/*
 * Runs one calibration step each time the tool is launched. When the form is shown, it places
 * LD_CALIB.ini, EEPROM.bin and model.ini beside the executable and reads the End.csv path from the
 * ini. runStep then parses the command line, opens the projector link from the ini's COMM and LAN
 * settings, turns the log off and calls the step. Steps pass data from one launch to the next only
 * through files: /SR writes EEPROM.bin, /CA and /CR store GAIN and R, G, B in the ini's CALIB
 * section, /CSY and /CSB rewrite the tables, and /DW sends the image back. A failure leaves
 * pErrorCode and pErrorCmmt for End.csv's ERR line.
 */
using System;
using System.Globalization;
using System.Windows.Forms;
using Microsoft.VisualBasic;

namespace LD_CALIB
{
    /// <summary>
    /// LD_CALIB's main dialog. When shown it runs the step its command line names
    /// ([/LV] /SR | /CA[=gain] | /CR | /CSY | /CSB | /DW), writes End.csv and closes.
    /// </summary>
    public partial class formMain : Form
    {
        private const string MyIniFile = "LD_CALIB.ini";
        private const string fModelIni = "model.ini";
        private const string fEEPROM = "EEPROM.bin";
        // Words 0-31 of EEPROM.bin are the LDY table, words 32-63 the LDB table.
        private const int fTableRows = 32;
        private const int fLDB = 32;
        /// <summary>
        /// This is the cap on the LDB top value that /CSB computes.
        /// </summary>
        private const int fLDMax = 1023;

        private string pIniFile;
        private string pEEPROM;

        public formMain()
        {
            InitializeComponent();
        }

        private void formMain_Shown(object sender, EventArgs e)
        {
            string aDir = My.MyProject.Application.Info.DirectoryPath;
            pIniFile = aDir + @"\" + MyIniFile;
            pEEPROM = aDir + @"\" + fEEPROM;
            Module1.pModel_ini = aDir + @"\" + fModelIni;
            Module1.pEND_CSV = Module1.ChangePath(Module1.GetMyIniParam(pIniFile, "FILE", "END_CSV"));

            // The whole step runs inside Shown, and the form closes once End.csv is written, on
            // success or failure.
            if (runStep(Interaction.Command()))
            {
                Module1.END_csv_(Module1.eEND_CSV.nOK);
            }
            else
            {
                Module1.END_csv_(Module1.eEND_CSV.nERR, Module1.pErrorCode, Module1.pErrorCmmt);
            }
            this.Close();
        }

        private bool runStep(string command_)
        {
            string aStep = "";
            Module1.pLVMode = false;
            // Options are upper-cased and split on spaces. /LV may come anywhere, and of the other
            // options the last one wins, so "/lv /sr /cr" runs /CR in LV mode.
            foreach (string aOpt in command_.ToUpper().Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries))
            {
                if (aOpt == "/LV")
                {
                    Module1.pLVMode = true;
                }
                else
                {
                    aStep = aOpt;
                }
            }
            lbSTEP.Text = aStep;
            lbSTEP.Refresh();

            // An unknown step, or an empty command line, fails with 200 before any port is opened.
            if (aStep != "/SR" && aStep != "/CA" && !aStep.StartsWith("/CA=") && aStep != "/CR" && aStep != "/CSY" && aStep != "/CSB" && aStep != "/DW")
            {
                Module1.pErrorCode = "200";
                Module1.pErrorCmmt = "Unknown option(" + command_.Trim() + ")!!";
                return false;
            }

            MDL_COMM.pPJ_Port = Module1.GetMyIniParam(pIniFile, "COMM", "PJ");
            // Val reads the leading number and gives 0 when there is none, so a missing BAUDRATE
            // or PORT becomes 0.
            MDL_COMM.pPJ_Baud = (int)Conversion.Val(Module1.GetMyIniParam(pIniFile, "COMM", "BAUDRATE"));
            MDL_COMM.pIPAddress = Module1.GetMyIniParam(pIniFile, "COMM", "LAN");
            MDL_COMM.pLan_Port = (int)Conversion.Val(Module1.GetMyIniParam(pIniFile, "LAN", "PORT"));

            if (!MDL_COMM.ComOpen_PJ())
            {
                return false;
            }
            try
            {
                // The log-off command goes first in every step, and if it fails the step is not
                // tried.
                if (!MDL_COMM.sendCmd_RSLOG_OFF())
                {
                    return false;
                }
                switch (aStep)
                {
                    case "/SR":
                        return stepSR();
                    case "/CR":
                        return stepCR();
                    case "/CSY":
                        return stepCSY();
                    case "/CSB":
                        return stepCSB();
                    case "/DW":
                        return stepDW();
                    default:
                        // Only /CA and /CA=... reach here: "/CA=1.5" gives 1.5 and a plain /CA
                        // gives 1.
                        return stepCA(aStep.StartsWith("/CA=") ? Conversion.Val(aStep.Substring(4)) : 1);
                }
            }
            catch (Exception ex)
            {
                // Any exception from a step, such as an EEPROM.bin shorter than 128 bytes, ends as
                // 203 with its message.
                Module1.pErrorCode = "203";
                Module1.pErrorCmmt = "LD_CALIB Exception:" + ex.Message;
                return false;
            }
            finally
            {
                // Runs on every path once the port has opened, including the returns inside try.
                MDL_COMM.ComClose_PJ();
            }
        }

        // /SR: the LD driver memory into EEPROM.bin.
        private bool stepSR()
        {
            byte[] aMemory = null;
            if (!MDL_COMM.sendCmd_PJ_Memory_Read(ref aMemory, Module1.pLVMode))
            {
                return false;
            }
            My.MyProject.Computer.FileSystem.WriteAllBytes(pEEPROM, aMemory, false);
            return true;
        }

        // /CA[=gain]: light on; the gain is kept for /CSB.
        private bool stepCA(double gain_)
        {
            if (!MDL_COMM.sendCmd_LIGHT_ONOFF(true, Module1.pLVMode))
            {
                return false;
            }
            // GAIN is stored only after the light command has succeeded.
            setCalib("GAIN", gain_);
            return true;
        }

        // /CR: the red, green and blue sensor readings are kept, then the light goes off.
        private bool stepCR()
        {
            int aRed = 0, aGreen = 0, aBlue = 0;
            if (!MDL_COMM.sendCmd_PJ_Sensor_Read(Module1.eSensorColor.nRed, ref aRed, Module1.pLVMode)) return false;
            if (!MDL_COMM.sendCmd_PJ_Sensor_Read(Module1.eSensorColor.nGreen, ref aGreen, Module1.pLVMode)) return false;
            // If any of the three reads fails, none of the values is stored and the light is left
            // on.
            if (!MDL_COMM.sendCmd_PJ_Sensor_Read(Module1.eSensorColor.nBlue, ref aBlue, Module1.pLVMode)) return false;
            setCalib("R", aRed);
            setCalib("G", aGreen);
            setCalib("B", aBlue);
            return MDL_COMM.sendCmd_LIGHT_ONOFF(false, Module1.pLVMode);
        }

        // /CSY: LDY[i] = Y x (32 - i) / 32, Y being word 0 as read.
        private bool stepCSY()
        {
            byte[] aMemory = readEEPROM();
            if (aMemory == null) return false;
            // Row 0 gets Y itself, so word 0 keeps its value and rows 1 to 31 fall off in even
            // steps.
            setTable(aMemory, 0, getWord(aMemory, 0));
            My.MyProject.Computer.FileSystem.WriteAllBytes(pEEPROM, aMemory, false);
            return true;
        }

        // /CSB: LDB[0] scaled so that blue meets GAIN x (R + G) / 2, at most 1023; then the table.
        private bool stepCSB()
        {
            byte[] aMemory = readEEPROM();
            if (aMemory == null) return false;
            double aBlue = getCalib("B");
            // Guards the division by B below, failing with 202 instead.
            if (aBlue == 0)
            {
                Module1.pErrorCode = "202";
                Module1.pErrorCmmt = "Blue sensor value is zero!!";
                return false;
            }
            double aTarget = getCalib("GAIN") * (getCalib("R") + getCalib("G")) / 2;
            // With word 32 at 500, GAIN at 1, R and G at 600 and B at 400, the target is 600 and
            // LDB[0] becomes 750. The cap is applied after rounding, and there is no lower bound.
            double aLDB = Math.Min(fLDMax, Math.Round(getWord(aMemory, fLDB) * aTarget / aBlue, MidpointRounding.AwayFromZero));
            setTable(aMemory, fLDB, (int)aLDB);
            My.MyProject.Computer.FileSystem.WriteAllBytes(pEEPROM, aMemory, false);
            return true;
        }

        // /DW: EEPROM.bin into the LD driver memory, then the revision from model.ini.
        private bool stepDW()
        {
            byte[] aMemory = readEEPROM();
            if (aMemory == null) return false;
            // The revision is written only after the memory write has succeeded.
            if (!MDL_COMM.sendCmd_PJ_Memory_Write(aMemory, Module1.pLVMode)) return false;
            // Val reads the leading number of model.ini, so "7" gives revision 7. A missing
            // model.ini throws, which ends as 203.
            int aRev = (int)Conversion.Val(My.MyProject.Computer.FileSystem.ReadAllText(Module1.pModel_ini));
            return MDL_COMM.sendCmd_PJ_Revision_Write(aRev, Module1.pLVMode);
        }

        private byte[] readEEPROM()
        {
            // Steps that read EEPROM.bin fail with 201 when /SR has not made it.
            if (!My.MyProject.Computer.FileSystem.FileExists(pEEPROM))
            {
                Module1.pErrorCode = "201";
                Module1.pErrorCmmt = "EEPROM.bin was not found!!";
                return null;
            }
            return My.MyProject.Computer.FileSystem.ReadAllBytes(pEEPROM);
        }

        private static int getWord(byte[] mem_, int word_)
        {
            // Words are little-endian, so bytes 0x66, 0x03 give 0x66 + 3 × 256 = 870.
            return mem_[word_ * 2] + mem_[word_ * 2 + 1] * 256;
        }

        private static void setTable(byte[] mem_, int first_, int top_)
        {
            for (int i = 0; i < fTableRows; i++)
            {
                // Row i holds top × (32 − i) / 32, rounded away from zero and written low byte
                // first. For top 413, row 16 is 206.5, stored as 207.
                int aValue = (int)Math.Round((double)top_ * (fTableRows - i) / fTableRows, MidpointRounding.AwayFromZero);
                mem_[(first_ + i) * 2] = (byte)(aValue & 0xFF);
                mem_[(first_ + i) * 2 + 1] = (byte)(aValue >> 8);
            }
        }

        private double getCalib(string key_)
        {
            return Conversion.Val(Module1.GetMyIniParam(pIniFile, "CALIB", key_));
        }

        private void setCalib(string key_, double value_)
        {
            // Invariant culture writes 1.5 rather than 1,5, which matches what getCalib reads back
            // with Val, since Val always takes a period as the decimal point.
            Module1.SetMyIniParam(pIniFile, "CALIB", key_, value_.ToString(CultureInfo.InvariantCulture));
        }
    }
}
