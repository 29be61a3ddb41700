using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;

namespace CALLARO
{
    public partial class CALLARO
    {
        /// <summary>
        /// Assigned by ThreadInit on the background thread and stays null if opening fails. The
        /// public methods either test it for null or catch the exception that using it throws.
        /// </summary>
        private Talnezo.Xeneth.XCamera m_camera;
        /// <summary>
        /// Switched by "debug=": 0 turns it off and any other number turns it on. Only the generic
        /// set branch of MediaExecute reads it.
        /// </summary>
        private bool Debugmode;
        private int Breite;
        private int Hoehe;
        private const int XSD_Force16 = 1;
        private const int XSD_Force8 = 2;
        private const int XSD_AlignLeft = 4;
        /// <summary>
        /// Holds the init thread started by Init.
        /// </summary>
        private System.Threading.Thread TH;
        /// <summary>
        /// Set by Close and never cleared, so after Close, Aktualisieren keeps giving false and
        /// GetBitmap keeps giving null.
        /// </summary>
        private bool BeendenFlag;
        /// <summary>
        /// Becomes true only once StartCapture has returned on the init thread. It separates
        /// "camera object exists but is not capturing" from "capturing".
        /// </summary>
        private bool IsInited;
        private int PropertyCount;

        public string GetVersion()
        {
            return "VELTRA XENETH V1.02";
        }

        /// <summary>
        /// The argument of a MediaExecute command, the text after the first "=": "set_width=640"
        /// gives "640". A command without "=" has none.
        /// </summary>
        private string getNetto(string sString)
        {
            // Only the first '=' splits, so a value may itself contain '=': "capture=a=b" yields
            // "a=b".
            int pos = sString.IndexOf('=');
            return pos < 0 ? "" : sString.Substring(pos + 1);
        }

        /// <summary>
        /// Runs on the background thread from Init, so construction does not block while the camera
        /// opens. IsInited is set only after StartCapture succeeds; if opening or starting fails,
        /// the camera is closed and dropped, so Aktualisieren gives false and GetBitmap null.
        /// </summary>
        public void ThreadInit()
        {
            try
            {
                // The camera is assigned before StartCapture. For a while m_camera is non-null
                // while IsInited is still false, and during that time Aktualisieren reports true
                // and GetBitmap draws the placeholder.
                m_camera = new Talnezo.Xeneth.XCamera("cam://0");
                m_camera.StartCapture();

                IsInited = true;
            }

            catch (Exception exc)
            {
                if (m_camera != null)
                    m_camera.Close();
                m_camera = null;
            }
        }

        public void Init()
        {
            // Construction returns at once; callers learn that the camera is ready only by polling
            // Aktualisieren or GetBitmap.
            TH = new System.Threading.Thread(ThreadInit);
            TH.Start();
        }

        public void Close()
        {
            // Set before stopping, so Aktualisieren or GetBitmap calls that start after this point
            // return false or null instead of touching the camera.
            BeendenFlag = true;

            // Exceptions from StopCapture or Close are swallowed, so Close does not throw.
            // m_camera keeps its reference.
            try
            {
                if (m_camera != null)
                {
                    m_camera.StopCapture();
                    m_camera.Close();
                }
            }

            catch (Exception exc)
            {
            }
        }

        /// <summary>
        /// Returns false after Close, when no camera object exists (not yet created or failed to
        /// open), or on any exception. While the camera exists but capture has not started, it
        /// returns true so the caller fetches the placeholder. Once capturing, it returns true only
        /// when GetFrameCount reports a queued frame.
        /// </summary>
        public bool Aktualisieren()
        {
            bool returnValue = false;
            try
            {
                if ((!((BeendenFlag))) & (!((m_camera == null))))
                {
                    if (((IsInited)))
                    {
                        if ((m_camera.GetFrameCount() > 0))
                        {
                            returnValue = true;
                        }

                        else
                        {
                            returnValue = false;
                        }

                        return returnValue;
                    }

                    // Camera created but capture not yet started: true, so the caller asks
                    // GetBitmap and receives the waiting image.
                    returnValue = true;
                    return returnValue;
                }

                returnValue = false;
            }

            catch (Exception exc)
            {
                returnValue = false;
            }
            return returnValue;
        }

        // *****************************************************************************
        public System.Drawing.Bitmap GetBitmap()
        {
            // Returns null after Close, with no camera, when capturing with no frame queued, or on
            // any exception. Returns a black placeholder while capture has not started. Otherwise
            // returns a new 32-bit bitmap holding one frame. Each non-null result is a new Bitmap
            // handed to the caller.
            System.Drawing.Bitmap returnValue;
            int Height = default(int);
            int Width = default(int);
            System.Drawing.Bitmap value = default(System.Drawing.Bitmap);
            try
            {
                if (!((BeendenFlag)))
                {
                    if (!((m_camera == null)))
                    {
                        Width = System.Convert.ToInt32(m_camera.Width);
                        Height = System.Convert.ToInt32(m_camera.Height);
                        // The size comes from the camera's Width and Height; values stored by
                        // set_width and set_height are not read here.
                        value = new System.Drawing.Bitmap(Width, Height, System.Drawing.Imaging.PixelFormat.Format32bppRgb);
                        if (((IsInited)))
                        {
                            // Example: 640 x 512 gives ROIpx = 327680. The int buffer gets 327681
                            // elements, and GetFrame is given 4 * 327680 = 1310720 bytes, one
                            // 4-byte int per pixel.
                            uint ROIpx = (uint)(Width * Height);
                            int[] arrRoi = new int[(int)(ROIpx + 1)];
                            if ((m_camera.GetFrameCount() > 0))
                            {
                                // Requested as Bgra32Bpp so each pixel fills one int. That matches
                                // the in-memory B, G, R, unused byte order of Format32bppRgb, so
                                // the pixels can be copied without conversion.
                                m_camera.GetFrame(global::Talnezo.Xeneth.FrameType.Bgra32Bpp, global::Talnezo.Xeneth.XGetFrameFlags.Blocking, arrRoi, 4 * ROIpx);
                                var bit = value;
                                var recta = new System.Drawing.Rectangle(0, 0, Width, Height);
                                var bmpdata = bit.LockBits(recta, System.Drawing.Imaging.ImageLockMode.ReadWrite, System.Drawing.Imaging.PixelFormat.Format32bppRgb);
                                // Copies ROIpx ints to Scan0 in one block. This works because a
                                // 32-bit-per-pixel row is already a multiple of 4 bytes, so the
                                // stride equals Width * 4 and rows carry no padding.
                                System.Runtime.InteropServices.Marshal.Copy(arrRoi, 0, bmpdata.Scan0, (int)ROIpx);
                                value.UnlockBits(bmpdata);
                            }

                            else
                            {
                                // Capturing, but no frame is queued yet: the caller gets null
                                // rather than the empty bitmap.
                                returnValue = null;
                                return returnValue;
                            }

                            // Drains the queue after the copy. Each further queued frame is
                            // fetched as Native into a null, zero-length buffer, which discards
                            // it. This repeats until the count reaches 0 or a XenethException ends
                            // the loop, so frames that piled up are not returned by later calls.
                            bool WaitForPossibleNextFrame = false;
                            while ((!WaitForPossibleNextFrame))
                            {
                                try
                                {
                                    if ((m_camera.GetFrameCount() > 0))
                                    {
                                        m_camera.GetFrame(global::Talnezo.Xeneth.FrameType.Native, default(global::Talnezo.Xeneth.XGetFrameFlags), IntPtr.Zero, 0);
                                    }

                                    else
                                    {
                                        WaitForPossibleNextFrame = true;
                                    }
                                }

                                catch (Talnezo.Xeneth.XenethException)
                                {
                                    // Any XenethException ends the draining loop, and the frame
                                    // fetched above is still returned. E_NO_FRAME is given when a
                                    // frame request times out -> not a fatal error.
                                    WaitForPossibleNextFrame = true;
                                }
                            }
                        }

                        else
                        {
                            // While the camera is still opening, the caller gets a black image
                            // with white 12-point text at (10, 10) instead of null.
                            var grap = System.Drawing.Graphics.FromImage(value);
                            grap.Clear(System.Drawing.Color.Black);
                            grap.DrawString("waiting xeneth cam ...", new System.Drawing.Font("Times New Roman", 12), System.Drawing.Brushes.White, 10, 10);
                        }

                        returnValue = value;
                        return returnValue;
                    }

                    else
                    {
                        returnValue = null;
                        return returnValue;
                    }
                }

                returnValue = null;
            }

            catch (Exception exc)
            {
                // Any exception, including one from LockBits or bitmap allocation, turns into a
                // null result.
                returnValue = null;
            }
            return returnValue;
        }

        public string MediaExecute(string sString)
        {
            // Commands are matched in order by case-sensitive substring search (InStr with
            // Binary), not by prefix, and the first match wins. So specific commands such as
            // "set_width=" or "setframerate=" must stay ahead of the generic "get" and "set"
            // prefix branches at the end. Replies are "true", "True", "false", "False" or a number
            // as text.
            string returnValue = default(string);
            try
            {
                int r = default(int);
                int replyValue = default(int);
                string captureFile = default(string);
                long property = default(long);
                double temperature = default(double);
                double integrationTime = default(double);
                string calibrationFile = default(string);
                string PathOfFileToLoad = default(string);
                string PathOfFolderToLoad = default(string);
                int selectedColourModeVal = default(int);
                String PathOfFileToSave = default(string);
                int nOnOff = default(int);
                double sensVin = default(double);
                double sensVref = default(double);
                int frameRate = default(int);
                double adcVin = default(double);
                double adcVref = default(double);
                int start = default(int);
                string propName = default(string);
                double value = default(double);

                // "debug=1" turns debug mode on and "debug=0" turns it off. A value that is not a
                // number throws, and the outer catch answers "False".
                if ((Strings.InStr(1, sString, "debug=", Microsoft.VisualBasic.CompareMethod.Binary) != 0))
                {
                    if ((Conversions.ToLong(getNetto(sString)) == 0))
                    {
                        Debugmode = false;
                    }

                    else
                    {
                        Debugmode = true;
                    }

                    returnValue = "true";
                    return returnValue;
                }

                if ((Strings.InStr(1, sString, "set_width=", Microsoft.VisualBasic.CompareMethod.Binary) != 0))
                {
                    // Only stored; this branch answers "true" and never reaches the camera,
                    // because it is matched before the generic set branch.
                    Breite = System.Convert.ToInt32(Conversions.ToLong(getNetto(sString)));
                    returnValue = "true";
                    return returnValue;
                }

                if ((Strings.InStr(1, sString, "set_height=", Microsoft.VisualBasic.CompareMethod.Binary) != 0))
                {
                    Hoehe = System.Convert.ToInt32(Conversions.ToLong(getNetto(sString)));
                    returnValue = "true";
                    return returnValue;
                }

                if ((Strings.InStr(1, sString, "gettemperature=", Microsoft.VisualBasic.CompareMethod.Binary) != 0))
                {
                    string strCn = getNetto(sString);
                    // InStr is 1-based and gives 0 when absent, so the argument must contain "/"
                    // (for example "gettemperature=0/1"); otherwise the answer is "false". The
                    // text around the "/" is not read further.
                    int nMod = Strings.InStr(1, strCn, "/", Microsoft.VisualBasic.CompareMethod.Binary);
                    if ((nMod > 0))
                    {
                        try
                        {
                            m_camera.GetPropertyValueL("Temperature", ref property);
                            r = System.Convert.ToInt32(property);
                        }

                        catch (Exception exc)
                        {
                        }

                        try
                        {
                            m_camera.GetPropertyValueF("Temperature", ref temperature);
                            // Math.Round uses round-half-to-even by default: 21.5 gives 22 and
                            // 22.5 gives 22. If the float read fails, replyValue stays 0 and "0"
                            // is returned.
                            replyValue = System.Convert.ToInt32(Math.Round(temperature));
                        }

                        catch (Exception exc)
                        {
                        }

                        returnValue = Conversions.ToString(replyValue);
                        return returnValue;
                    }

                    returnValue = "false";
                    return returnValue;
                }

                // Camera failures, including a missing camera, are swallowed here and still answer
                // "true". A value that does not parse, such as "setintegrationtime=abc", throws
                // outside the inner try and the outer catch answers "False".
                if ((Strings.InStr(1, sString, "setintegrationtime=", Microsoft.VisualBasic.CompareMethod.Binary) != 0))
                {
                    integrationTime = Conversions.ToDouble(getNetto(sString));
                    try
                    {
                        m_camera.SetPropertyValueF("IntegrationTime", integrationTime, ("us"));
                    }

                    catch (Exception exc)
                    {
                    }

                    returnValue = "true";
                    return returnValue;
                }

                // The match text has no "=", so any string containing the word matches. The path
                // after "=" must name an existing file, else "False" is returned without touching
                // the camera. LoadCalibration is not wrapped, so a failure there gives "False"
                // from the outer catch.
                if ((Strings.InStr(1, sString, "loadcalibrationpack", Microsoft.VisualBasic.CompareMethod.Binary) != 0))
                {
                    calibrationFile = getNetto(sString);
                    if (System.IO.File.Exists(calibrationFile))
                    {
                        m_camera.LoadCalibration(calibrationFile, default(global::Talnezo.Xeneth.XLoadCalibrationFlags));
                        returnValue = "True";
                        return returnValue;
                    }

                    else
                    {
                        returnValue = "False";
                        return returnValue;
                    }
                }

                // Clamped to 0..3 before the cast to ColourMode: "setcolourmode=7" becomes 3 and
                // "setcolourmode=-2" becomes 0.
                if ((Strings.InStr(1, sString, "setcolourmode=", Microsoft.VisualBasic.CompareMethod.Binary) != 0))
                {
                    selectedColourModeVal = System.Convert.ToInt32(Conversions.ToLong(getNetto(sString)));
                    if (selectedColourModeVal < 0)
                    {
                        selectedColourModeVal = 0;
                    }

                    if (selectedColourModeVal > 3)
                    {
                        selectedColourModeVal = 3;
                    }

                    m_camera.SetColourMode((Talnezo.Xeneth.ColourMode)selectedColourModeVal);
                    returnValue = "true";
                    return returnValue;
                }

                if ((Strings.InStr(1, sString, "loadcolourprofile", Microsoft.VisualBasic.CompareMethod.Binary) != 0))
                {
                    // The profile is loaded before the mode switches to Profile. If loading
                    // throws, the mode is left unchanged and the outer catch answers "False".
                    PathOfFileToLoad = getNetto(sString);
                    m_camera.LoadColourProfile(PathOfFileToLoad);
                    m_camera.SetColourMode(global::Talnezo.Xeneth.ColourMode.Profile);
                    returnValue = "true";
                    return returnValue;
                }

                if ((Strings.InStr(1, sString, "loadsettings=", Microsoft.VisualBasic.CompareMethod.Binary) != 0))
                {
                    // Load errors are swallowed, so this answers "true" whether or not the
                    // settings were applied; savesettings below behaves the same.
                    PathOfFolderToLoad = getNetto(sString);
                    try
                    {
                        m_camera.LoadSettings(PathOfFolderToLoad);
                    }

                    catch (Exception exc)
                    {
                    }

                    returnValue = "true";
                    return returnValue;
                }

                if ((Strings.InStr(1, sString, "savesettings=", Microsoft.VisualBasic.CompareMethod.Binary) != 0))
                {
                    PathOfFileToSave = getNetto(sString);
                    try
                    {
                        m_camera.SaveSettings(PathOfFileToSave);
                    }

                    catch (Exception exc)
                    {
                    }

                    returnValue = "true";
                    return returnValue;
                }
                if ((Strings.InStr(1, sString, "setfan=", Microsoft.VisualBasic.CompareMethod.Binary) != 0))
                {
                    // Any nonzero value turns the fan on, for example "setfan=2". The reply is not
                    // a status: it is the value read from "_CAM_SER" as text, or "0" if that read
                    // fails.
                    nOnOff = System.Convert.ToInt32(Conversions.ToLong(getNetto(sString)));
                    try
                    {
                        if ((nOnOff == 0))
                        {
                            m_camera.SetPropertyValueL("Fan", 0, "bool");
                        }

                        else
                        {
                            m_camera.SetPropertyValueL("Fan", 1, "bool");
                        }
                    }

                    catch (Exception exc)
                    {
                    }

                    try
                    {
                        m_camera.GetPropertyValueL("_CAM_SER", ref property);
                        replyValue = System.Convert.ToInt32(property);
                    }

                    catch (Exception exc)
                    {
                    }

                    returnValue = Conversions.ToString(replyValue);
                    return returnValue;
                }

                // Like the three voltage commands after it: parse a double, set it with unit "v",
                // swallow camera errors, answer "true".
                if ((Strings.InStr(1, sString, "setsensvin=", Microsoft.VisualBasic.CompareMethod.Binary) != 0))
                {
                    sensVin = Conversions.ToDouble(getNetto(sString));
                    try
                    {
                        m_camera.SetPropertyValueF("SensVIN", sensVin, "v");
                    }
                    catch (Exception exc)
                    {
                    }

                    returnValue = "true";
                    return returnValue;
                }
                if ((Strings.InStr(1, sString, "setsensvref=", Microsoft.VisualBasic.CompareMethod.Binary) != 0))
                {
                    sensVref = Conversions.ToDouble(getNetto(sString));
                    try
                    {
                        m_camera.SetPropertyValueF("SensVREF", sensVref, ("v"));
                    }

                    catch (Exception exc)
                    {
                    }

                    returnValue = "true";
                    return returnValue;
                }

                if ((Strings.InStr(1, sString, "setframerate=", Microsoft.VisualBasic.CompareMethod.Binary) != 0))
                {
                    frameRate = Conversions.ToInteger(getNetto(sString));
                    try
                    {
                        // The rate is set as an integer property with unit "hz"; camera errors are
                        // swallowed and "true" is returned.
                        m_camera.SetPropertyValueL("SensFrameRate", frameRate, "hz");
                    }

                    catch (Exception exc)
                    {
                    }

                    returnValue = "true";
                    return returnValue;
                }

                if ((Strings.InStr(1, sString, "setadcvin=", Microsoft.VisualBasic.CompareMethod.Binary) != 0))
                {
                    adcVin = Conversions.ToDouble((getNetto(sString)));
                    try
                    {
                        m_camera.SetPropertyValueF("ADCVIN", adcVin, ("v"));
                    }

                    catch (Exception exc)
                    {
                    }

                    returnValue = "true";
                    return returnValue;
                }

                if ((Strings.InStr(1, sString, "setadcvref=", Microsoft.VisualBasic.CompareMethod.Binary) != 0))
                {
                    adcVref = Conversions.ToDouble((getNetto(sString)));
                    try
                    {
                        m_camera.SetPropertyValueF("ADCVREF", adcVref, ("v"));
                    }

                    catch (Exception exc)
                    {
                    }

                    returnValue = "true";
                    return returnValue;
                }
                if ((Strings.InStr(1, sString, "capture=", Microsoft.VisualBasic.CompareMethod.Binary) != 0))
                {
                    captureFile = getNetto(sString);
                    // SaveData is not wrapped; a failure answers "False" through the outer catch.
                    m_camera.SaveData(captureFile, 0);
                    returnValue = "true";
                    return returnValue;
                }

                // A case-sensitive test on the first three characters. The answer is "True"
                // (capitalised by Conversions.ToString) and the camera is not queried.
                if ((Strings.Left(sString, 3) == "get"))
                {
                    start = 0;
                    propName = "";
                    start = Strings.InStr(sString, "=", Microsoft.VisualBasic.CompareMethod.Binary);
                    if ((start > 0))
                    {
                        // Mid is 1-based. In "getGain=", '=' is at position 8, so Mid(s, 4, 4)
                        // gives "Gain".
                        propName = Strings.Mid(sString, 4, (start - 4));
                    }
                    returnValue = Conversions.ToString(true);
                    return returnValue;
                }

                // Generic set: in debug mode ("debug=1") this shows a modal message box with the
                // name and value before applying it, which blocks the calling thread until it is
                // dismissed.
                if ((Strings.Left(sString, 3) == "set"))
                {
                    start = 0;
                    propName = "";
                    start = Strings.InStr(sString, "=", Microsoft.VisualBasic.CompareMethod.Binary);
                    if ((start > 0))
                    {
                        // Example: "setGain=2.5" gives propName "Gain" and value 2.5, which are
                        // passed on unitless.
                        propName = Strings.Mid(sString, 4, (start - 4));
                    }
                    value = Conversions.ToDouble(getNetto(sString));
                    if (Debugmode) Interaction.MsgBox(propName + "" + (((char)(13))).ToString() + "" + (((char)(10))).ToString() + "" + value, Microsoft.VisualBasic.MsgBoxStyle.OkOnly, null);
                    try
                    {
                        // Camera errors, including an unknown property name, are swallowed and the
                        // answer is still "True".
                        m_camera.SetPropertyValueF(propName, value, "");
                    }

                    catch (Exception exc)
                    {
                    }

                    returnValue = Conversions.ToString(true);
                    return returnValue;
                }
                // No command matched.
                returnValue = "false";
            }

            catch (Exception exc)
            {
                // Parse failures and camera calls outside an inner try end here with "False".
                returnValue = Conversions.ToString(false);
            }
            return returnValue;
        }
        // *****************************************************************************
        public CALLARO()
        {
            // The flags are set before Init starts the thread, because the thread itself sets
            // IsInited and clearing it afterwards could undo that.
            BeendenFlag = false;
            IsInited = false;

            Init();
        }
    }
}
