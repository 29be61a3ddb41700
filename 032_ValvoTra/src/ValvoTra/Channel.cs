/*
 * Holds the settings of one communication channel for editing in a property grid, and converts
 * them to and from a packed record of type pr_ch_type. That record keeps 20 short columns per
 * channel row plus several string arrays. The first constructor decodes one row into fields, often
 * reading several fields from the same column, either as single bits or as whole values. Property
 * setters take edits and silently drop values outside their ranges, and setValue writes one
 * property back into the row, found by its localised display text. setToDefaults fills in
 * per-driver defaults through the same setters, so those values reach the record only through
 * later setValue calls. Static helpers map driver numbers to display names and file names, map
 * names back to numbers, and list the driver numbers a project uses.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing.Design;
using System.Linq;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using ValvoTra.CustomPropertyGrid;
using BrowsableAttribute = System.ComponentModel.BrowsableAttribute;
using TypeConverterAttribute = System.ComponentModel.TypeConverterAttribute;
using EditorAttribute = System.ComponentModel.EditorAttribute;
using BooleanConverter = System.ComponentModel.BooleanConverter;

namespace ValvoTra
{
    /// <summary>
    /// Each instance decodes one channel row. dranetraNr has no setter, so the driver number stays
    /// fixed once a constructor sets it. setToDefaults and setValue branch on it, and so do the
    /// constructor's special cases for drivers 1, 26, 38, 45 and 66.
    /// </summary>
    public class Channel
    {
        // Treibernummern, für die beim Senden Zusatzdateien gebraucht werden.
        public enum DRANETRA_TYPE
        {
            /// <summary>
            /// 15 is also the number that DRANETRANumberToName turns into "Beckhoff TWINCAT" and
            /// that GetDRANETRAFilename turns into "DRANETRA1TWIN.dll".
            /// </summary>
            DRANETRA_15CE = 15
        }

        /// <summary>
        /// Reads row channelNr of ch_type and fills every field from its column, whatever the
        /// driver. A column means different things for different drivers. Column 7, for example,
        /// feeds Checksumme, ProtokollFormat, FXTyp, Signal, Handshake, MPIAdresse, SPSTyp,
        /// AdressierungsArt, Wiederanlauf, MPIAdresseCard, S7Typ, PPIAdresse and
        /// ÜbertragungsProtokoll, and dranetraNr decides which of these readings applies. Fields
        /// are written directly, so setter range checks are not applied on this path. A null entry
        /// in RemoteName, RemotePort, Username or Password throws NullReferenceException at
        /// TrimEnd.
        /// </summary>
        public Channel(int channelNr, ref Channel.pr_ch_type ch_type)
        {
            // Copying the struct copies its array references. pch therefore refers to the same
            // arrays as the caller's record, not to a snapshot of their contents.
            pch = ch_type;
            // Channels 8 and 9 get fixed driver numbers 98 and 99 rather than column 0 of their
            // row. Those numbers name "CALROZO TCP\IP" and "DDE-Direkt" in DRANETRANumberToName.
            if (channelNr == 8)
            {
                this.m_dranetraNr = 98;
            }
            else if (channelNr == 9)
            {
                this.m_dranetraNr = 99;
            }
            else
            {
                // Every other row keeps its driver number in column 0. A row whose column 0 holds
                // 26, for example, gives dranetraNr 26.
                this.m_dranetraNr = (int)ch_type.Kanal[channelNr, 0];
            }
            this.m_lfdNr = channelNr;
            // Column 1 is also read below as PortAdresse and VerbindungsNr. setValue writes it
            // back under any of those three display names, so the one written last decides the
            // stored number.
            this.m_SchnittstellenNr = (int)ch_type.Kanal[channelNr, 1];
            // Column 4 is the error tolerance. It is read directly, so a stored value outside the
            // setter's 0 to 9 range is kept as it is.
            this.m_fehlertoleranz = (int)ch_type.Kanal[channelNr, 4];
            // Column 5 stores the baud rate divided by 10, so a stored 960 gives 9600 and a stored
            // 1920 gives 19200. setValue divides by 10 again when writing. AuffrischIntervall and
            // Kanal1Rate read the same column without the factor.
            this.m_baudrate = checked((int)ch_type.Kanal[channelNr, 5] * 10);
            // A set bit 0 of column 6 means 7 data bits and a clear bit means 8. For example, a
            // column value of 5 (binary 101) gives 8 - 1 = 7, and a value of 4 gives 8.
            this.m_datenformat = checked(8 - ((int)ch_type.Kanal[channelNr, 6] & 1));
            // Bit 1 selects the stop bits. (value & 2) is 0 or 2; halving it and adding one gives
            // 1 or 2. For example, column 6 = 2 gives 2 stop bits and column 6 = 5 gives 1. The
            // double arithmetic and rounding only bring the result back to an int.
            this.m_stopBit = checked((int)Math.Round(unchecked(((double)((int)ch_type.Kanal[channelNr, 6] & 2) / 2.0 + 1.0))));
            // Parity is 0 whenever bit 2 is clear, whatever bit 3 holds. With bit 2 set, a clear
            // bit 3 gives 1 and a set bit 3 gives 2. For example, column 6 = 12 (bits 2 and 3)
            // gives 2, 4 gives 1, and 8 gives 0.
            if (((int)ch_type.Kanal[channelNr, 6] & 4) == 0)
            {
                this.m_Parität = 0;
            }
            else if (((int)ch_type.Kanal[channelNr,  6] & 8) == 0)
            {
                this.m_Parität = 1;
            }
            else
            {
                this.m_Parität = 2;
            }
            // Bit 0 of column 7 is the checksum flag. The same bit is read below as
            // ProtokollFormat for drivers other than 1 and as ÜbertragungsProtokoll, so writing
            // one of these through setValue changes what the others read next time.
            if (((int)ch_type.Kanal[channelNr,  7] & 1) != 0)
            {
                this.m_CheckSumme = true;
            }
            else
            {
                this.m_CheckSumme = false;
            }
            int Nr = this.m_dranetraNr;
            // Driver 1 keeps its protocol format in bit 1 instead of bit 0, as 1 or 2. A set bit 1
            // gives 2 - 1 = 1 and a clear bit gives 2. setValue writes the value back the same
            // way.
            if (Nr != 1)
            {
                // For every other driver the format is bit 0 alone, giving 0 or 1.
                this.m_ProtokollFormat = (int)ch_type.Kanal[channelNr, 7] & 1;
            }
            else
            {
                this.m_ProtokollFormat = checked((int)Math.Round(unchecked(2.0 - (double)((int)ch_type.Kanal[channelNr,  7] & 2) / 2.0)));
            }
            // A set bit 1 of column 7 gives type 1, or type 2 for driver 26, whose MTCPTyp
            // property reads this same field. A clear bit gives 0. For example, column 7 = 2 gives
            // 2 on driver 26 and 1 on driver 2.
            if (((int)ch_type.Kanal[channelNr, 7] & 2) != 0)
            {
                if ((this.m_dranetraNr == 26))
                {
                    this.m_FXTyp = 2;
                }
                else
                {
                    this.m_FXTyp = 1;
                }
            }
            else
            {
                this.m_FXTyp = 0;
            }
            // MPIAdresse takes the whole column 7 value, flag bits included. Because this is a
            // direct field write, it skips the setter's 0 to 31 check.
            this.m_MPIAdresse = (int)ch_type.Kanal[channelNr, 7];
            byte Position = 0;
            byte Anzahl = 2;
            // The matching writes in setValue put Signal in bits 0 and 1 of column 7, as bit 0
            // plus twice bit 1.
            int Signal = (int)GlobalFile.GetBits16(ref ch_type.Kanal[channelNr, 7], ref Position, ref Anzahl);
            // This goes through the property, whose setter stores any value without a check.
            this.Signal = Signal;
            Anzahl = 2;
            Position = 2;
            // setValue writes Handshake into bits 2 and 3 of column 7, the bits above those used
            // by Signal.
            int Handshake = (int)GlobalFile.GetBits16(ref ch_type.Kanal[channelNr, 7], ref Anzahl, ref Position);
            // Handshake is stored in an object field; its getter converts it back with
            // Conversions.ToInteger on every read.
            this.Handshake = Handshake;
            // Driver 45 keeps the last MPI address in column 6 instead of column 3. setValue uses
            // the same split when writing.
            if ((this.dranetraNr == 45))
            {
                this.m_LastMPIAdresse = (int)ch_type.Kanal[channelNr, 6];
            }
            else
            {
                this.m_LastMPIAdresse = (int)ch_type.Kanal[channelNr, 3];
            }
            // SPSTyp, and AdressierungsArt further down, also take the whole of column 7.
            // PortAdresse and SpeicherAdresse keep the raw shorts of columns 1 and 2, and
            // IRQAdresse takes column 3.
            this.m_SPSType = (int)ch_type.Kanal[channelNr, 7];
            this.m_PortAdresse = ch_type.Kanal[channelNr, 1];
            this.m_SpeicherAdresse = ch_type.Kanal[channelNr, 2];
            this.m_IRQAdresse = (int)ch_type.Kanal[channelNr, 3];
            this.m_AdressierungsArt = (int)ch_type.Kanal[channelNr, 7];
            // The RemoteName entry feeds ServerName, PhoenixProjektPfad, RemoteName, DeviceName
            // and ReportName alike. TrimEnd removes the trailing blanks and NUL characters of
            // fixed-width text, so "ABC  \0\0" becomes "ABC".
            this.m_ServerName = ch_type.RemoteName[channelNr].TrimEnd(new char[]
            {
                ' ',
                '\0'
            });
            // AuffrischIntervall reads column 5 as it is, without the factor of 10 that Baudrate
            // applies.
            this.m_AuffrischIntervall = (int)ch_type.Kanal[channelNr, 5];
            this.m_PhoenixProjektPfad = ch_type.RemoteName[channelNr].TrimEnd(new char[]
            {
                ' ',
                '\0'
            });
            this.m_RemoteName = ch_type.RemoteName[channelNr].TrimEnd(new char[]
            {
                ' ',
                '\0'
            });
            // The RemotePort entry feeds Port, LokalRemotePort, LokalIPAdresse, ReadWritePort,
            // TSAP, ClientID and Community. Each of them gets the same trimmed text here.
            this.m_Port = ch_type.RemotePort[channelNr].TrimEnd(new char[]
            {
                ' ',
                '\0'
            });
            this.m_LokalRemotePort = ch_type.RemotePort[channelNr].TrimEnd(new char[]
            {
                ' ',
                '\0'
            });

            this.m_LokalIPAdresse = ch_type.RemotePort[channelNr].TrimEnd(new char[]
            {
                ' ',
                '\0'
            });

            // A stored value of exactly "3671", ignoring surrounding blanks, is shown as an empty
            // local IP address. Any other text is kept, other numbers included.
            if (Operators.CompareString(this.m_LokalIPAdresse.Trim(), "3671", false) == 0)
            {
                this.m_LokalIPAdresse = "";
            }

            // ÜbertragungsProtokoll is bit 0 of column 7, the same bit as Checksumme.
            // SaiaSBusÜbertragung and KNXAdressierung read this field as well.
            this.m_ÜbertragungsProtokoll = (int)ch_type.Kanal[channelNr,  7] & 1;
            // Kanal1Rate reads column 5 and Kanal2Rate reads column 8, both as raw numbers without
            // scaling.
            this.m_Kanal1Rate = (int)ch_type.Kanal[channelNr, 5];
            this.m_Kanal2Rate = (int)ch_type.Kanal[channelNr, 8];
            // Only driver 38 (column 6) and driver 66 (column 2) load a timeout. For every other
            // driver m_TimeOut stays at its default of 0.
            int Nr2 = this.dranetraNr;
            if (Nr2 != 38)
            {
                if (Nr2 == 66)
                {
                    this.m_TimeOut = (int)ch_type.Kanal[channelNr, 2];
                }
            }
            else
            {
                this.m_TimeOut = (int)ch_type.Kanal[channelNr, 6];
            }
            // Wiederanlauf, MPIAdresseCard, S7Typ and PPIAdresse below each take the whole of
            // column 7 too, so all of them start with the same number.
            this.m_WiederAnlauf = (int)ch_type.Kanal[channelNr, 7];
            this.m_MPIAdresseCard = (int)ch_type.Kanal[channelNr, 7];
            this.m_DeviceName = ch_type.RemoteName[channelNr].TrimEnd(new char[]
            {
                ' ',
                '\0'
            });
            this.m_S7Typ = (int)ch_type.Kanal[channelNr, 7];
            this.m_VerbindungsNr = (int)ch_type.Kanal[channelNr, 1];
            this.m_ReadWritePort = ch_type.RemotePort[channelNr].TrimEnd(new char[]
            {
                ' ',
                '\0'
            });
            this.m_TSAP = ch_type.RemotePort[channelNr].TrimEnd(new char[]
            {
                ' ',
                '\0'
            });
            // StationsNr shares column 3 with IRQAdresse and LastMPIAdresse.
            this.m_StationsNr = (int)ch_type.Kanal[channelNr, 3];
            this.m_PPIAdr = (int)ch_type.Kanal[channelNr, 7];
            // The alias is taken without TrimEnd, so a null entry stays null here instead of
            // throwing.
            this.m_Channel_Alias_Name = ch_type.Channel_Alias_Name[channelNr];
            // ClientID also backs SAPID and SpecialParameter, so all three show this one
            // RemotePort text.
            this.m_ClientID = ch_type.RemotePort[channelNr].TrimEnd(new char[]
            {
                ' ',
                '\0'
            });
            this.m_ClientID = this.m_ClientID;
            // The Username entry backs both UserName and ApiConsumer through m_Username.
            this.m_Username = ch_type.Username[channelNr].TrimEnd(new char[]
            {
                ' ',
                '\0'
            });
            // The plain password goes into m_Password. The Password property only ever returns
            // "...", and PasswordKlartext exposes the real text.
            this.m_Password = ch_type.Password[channelNr].TrimEnd(new char[]
            {
                ' ',
                '\0'
            });
            // Token reads the same Password entry, so m_Token and m_Password start with the same
            // text and then change independently.
            this.m_Token = ch_type.Password[channelNr].TrimEnd(new char[]
            {
                ' ',
                '\0'
            });

            // Community also comes from the RemotePort entry. setValue trims both ends when it
            // writes this value back.
            this.m_Community = ch_type.RemotePort[channelNr].TrimEnd(new char[] {
                ' ',
                '\0'
            });
            // ReportName is the sixth field loaded from the RemoteName entry.
            this.m_ReportName = ch_type.RemoteName[channelNr].TrimEnd(new char[] {
                ' ',
                '\0'
            });
        }

        /// <summary>
        /// Builds a channel from a driver number alone, such as "26", which Conversions.ToInteger
        /// parses with Visual Basic rules. Every other field keeps its default (0, false or null),
        /// so string getters return null until setToDefaults or a setter fills them. lfdNr stays 0
        /// and pch keeps null arrays.
        /// </summary>
        public Channel(string dranetraNr)
        {
           
            this.m_dranetraNr = Conversions.ToInteger(dranetraNr);
        }

        /// <summary>
        /// Stores the value as given, with no check. It carries no grid attributes and is not read
        /// by any member of this class.
        /// </summary>
        public bool HideExtendedSettings
        {
            get
            {
                return this.m_HideExtendedSettings;
            }
            set
            {
                this.m_HideExtendedSettings = value;
            }
        }

        /// <summary>
        /// Hidden from the grid and read-only. setToDefaults, setValue and the first constructor
        /// all switch on this number.
        /// </summary>
        [Browsable(false)]
        public int dranetraNr
        {
            get
            {
                return this.m_dranetraNr;
            }
        }

        /// <summary>
        /// The row index passed to the first constructor; the string constructor leaves it at 0.
        /// </summary>
        [Browsable(false)]
        public int lfdNr
        {
            get
            {
                return this.m_lfdNr;
            }
        }

        /// <summary>
        /// The DisplayName key doubles as setValue's lookup key. setValue recognises this property
        /// by the localised text of "*frmChannels_Fehlertoleranz", so renaming a key here needs the
        /// same change there. The same holds for every property that setValue writes.
        /// </summary>
        [DisplayName("*frmChannels_Fehlertoleranz")]
        [PropertyOrder(1),CustomPropertyGrid.customDescription("*Channels_Fehlertoleranz")]
        [TypeConverter(typeof(FehlertoleranzConverter))]
        public int Fehlertoleranz
        {
            get
            {
                return this.m_fehlertoleranz;
            }
            set
            {
                // Values outside 0 to 9 are ignored without any error. Assigning 10, for example,
                // leaves the previous value in place.
                if (value >= 0 && value <= 9)
                {
                    this.m_fehlertoleranz = value;
                }
            }
        }

        [TypeConverter(typeof(SchnittstellenConverter))]
        [DisplayName("*frmChannels_Schnittstelle"), customDescription("*Channels_Schnittstelle"),PropertyOrder(1)]
        public int SchnittstellenNr
        {
            get
            {
                return this.m_SchnittstellenNr;
            }
            set
            {
                // Accepts 1 to 99. Assigning 0 or 100 is dropped silently.
                if (value >= 1 && value <= 99)
                {
                    this.m_SchnittstellenNr = value;
                }
            }
        }

        /// <summary>
        /// Baudrate has no range check, and any int is kept. setValue later stores Baudrate / 10 in
        /// a short with checked arithmetic, so a rate whose tenth exceeds 32767 throws
        /// OverflowException there. 115200, for example, becomes 11520 and still fits.
        /// </summary>
        [TypeConverter(typeof(BaudratenConverter))]
        [CustomPropertyGrid.customDescription("*Channels_Speed"), PropertyOrder(2), DisplayName("*frmChannels_Speed")]
        public int Baudrate
        {
            get
            {
                return this.m_baudrate;
            }
            set
            {
                this.m_baudrate = value;
            }
        }

        [DisplayName("*frmChannels_Datenformat"), CustomPropertyGrid.customDescription("*Channels_Datenformat"), TypeConverter(typeof(DatenformatConverter)), PropertyOrder(3)]
        public int Datenformat
        {
            get
            {
                return this.m_datenformat;
            }
            set
            {
                // Only 7 and 8 are kept, the two values the single bit 0 of column 6 can hold.
                if (value == 7 || value == 8)
                {
                    this.m_datenformat = value;
                }
            }
        }

        [TypeConverter(typeof(StopBitConverter)), CustomPropertyGrid.customDescription("*Channels_StopBit"), DisplayName("*frmChannels_StopBit"), PropertyOrder(4)]
        public int StopBit
        {
            get
            {
                return this.m_stopBit;
            }
            set
            {
                // Only 1 or 2 are kept, matching bit 1 of column 6.
                if (value == 1 || value == 2)
                {
                    this.m_stopBit = value;
                }
            }
        }

        [PropertyOrder(5), TypeConverter(typeof(ParitätsConverter)), DisplayName("*frmChannels_Parity"), CustomPropertyGrid.customDescription("*Channels_Parity")]
        public int Parität
        {
            get
            {
                return this.m_Parität;
            }
            set
            {
                // 0, 1 or 2 are kept, the three states that bits 2 and 3 of column 6 encode.
                if (value >= 0 && value <= 2)
                {
                    this.m_Parität = value;
                }
            }
        }

        /// <summary>
        /// Bit 0 of column 7. setValue sets or clears only that bit and keeps the other bits of the
        /// column.
        /// </summary>
        [DisplayName("*frmChannels_Checksum"), CustomPropertyGrid.customDescription("*Channels_Checksum"), TypeConverter(typeof(BooleanConverter)), PropertyOrder(6)]
        public bool Checksumme
        {
            get
            {
                return this.m_CheckSumme;
            }
            set
            {
                this.m_CheckSumme = value;
            }
        }

        /// <summary>
        /// ProtokollFormat has no range check. For drivers other than 1, setValue treats any
        /// nonzero value as a set bit 0. For driver 1 it writes only 1 and 2 and ignores other
        /// values.
        /// </summary>
        [DisplayName("*frmChannels_ProtokollFormat"), PropertyOrder(7), TypeConverter(typeof(ProtokollFormatConverter)), CustomPropertyGrid.customDescription("*Channels_ProtokollFormat")]
        public int ProtokollFormat
        {
            get
            {
                return this.m_ProtokollFormat;
            }
            set
            {
                this.m_ProtokollFormat = value;
            }
        }


        /// <summary>
        /// Any int is kept. setValue writes only 0 to 3, so other values leave column 7 unchanged.
        /// </summary>
        [TypeConverter(typeof(SignalConverter)), CustomPropertyGrid.customDescription("*Channels_Signal"), DisplayName("*frmChannels_Signal"), PropertyOrder(8)]
        public int Signal
        {
            get
            {
                return this.m_Signal;
            }
            set
            {
                this.m_Signal = value;
            }
        }

        /// <summary>
        /// The backing field is an object, and Conversions.ToInteger turns it into an int on each
        /// read. As with Signal, setValue writes only the values 0 to 3.
        /// </summary>
        [TypeConverter(typeof(HandshakeConverter)), PropertyOrder(9), CustomPropertyGrid.customDescription("*Channels_Handshake"), DisplayName("*frmChannels_Handshake")]
        public int Handshake
        {
            get
            {
                return Conversions.ToInteger(this.m_Handshake);
            }
            set
            {
                this.m_Handshake = value;
            }
        }

        /// <summary>
        /// FXTyp shares m_FXTyp with MTCPTyp, and both appear in the grid at different positions.
        /// </summary>
        [PropertyOrder(8), DisplayName("*frmChannels_FXTyp"), TypeConverter(typeof(FXTypConverter)), CustomPropertyGrid.customDescription("*Channels_FXTyp")]
        public int FXTyp
        {
            get
            {
                return this.m_FXTyp;
            }
            set
            {
                // Only 0 or 1 is accepted here, although the constructor stores 2 for driver 26.
                // That value 2 is set through MTCPTyp, which writes the same field without this
                // check.
                if (value == 0 || value == 1)
                {
                    this.m_FXTyp = value;
                }
            }
        }

        [CustomPropertyGrid.customDescription("*Channels_MPIAdr"), DisplayName("*frmChannels_MPIAdr"), PropertyOrder(9), TypeConverter(typeof(AdrConverter))]
        public int MPIAdresse
        {
            get
            {
                return this.m_MPIAdresse;
            }
            set
            {
                // Addresses 0 to 31 are kept. setValue stores the value as the whole of column 7,
                // which also clears any flag bits held there.
                if (value >= 0 && value <= 31)
                {
                    this.m_MPIAdresse = value;
                }
            }
        }

        [PropertyOrder(10), CustomPropertyGrid.customDescription("*Channels_LastMPIAdr"), DisplayName("*frmChannels_LastMPIAdr"), TypeConverter(typeof(AdrConverter))]
        public int LastMPIAdresse
        {
            get
            {
                return this.m_LastMPIAdresse;
            }
            set
            {
                // The same 0 to 31 range. setValue writes column 6 for driver 45 and column 3 for
                // all others.
                if (value >= 0 && value <= 31)
                {
                    this.m_LastMPIAdresse = value;
                }
            }
        }

        [TypeConverter(typeof(SPSTypConverter)), CustomPropertyGrid.customDescription("*Channels_SPSTyp"), PropertyOrder(11), DisplayName("*frmChannels_SPSTyp")]
        public int SPSTyp
        {
            get
            {
                return this.m_SPSType;
            }
            set
            {
                // 0 or 1 are kept, and setValue writes the value as the whole of column 7.
                if (value == 0 || value == 1)
                {
                    this.m_SPSType = value;
                }
            }
        }

        /// <summary>
        /// A short with no range check; setValue copies it unchanged into column 1.
        /// </summary>
        [DisplayName("*frmChannels_PortAdr"), TypeConverter(typeof(HexConverter)), CustomPropertyGrid.customDescription("*Channels_PortAdr"), PropertyOrder(12)]
        public short PortAdresse
        {
            get
            {
                return this.m_PortAdresse;
            }
            set
            {
                this.m_PortAdresse = value;
            }
        }

        /// <summary>
        /// A short with no range check; setValue copies it unchanged into column 2, the column
        /// TimeOut uses for drivers other than 38.
        /// </summary>
        [PropertyOrder(13), TypeConverter(typeof(HexConverter)), DisplayName("*frmChannels_SpeicherAdr"), CustomPropertyGrid.customDescription("*Channels_SpeicherAdr")]
        public short SpeicherAdresse
        {
            get
            {
                return this.m_SpeicherAdresse;
            }
            set
            {
                this.m_SpeicherAdresse = value;
            }
        }

        [PropertyOrder(14), CustomPropertyGrid.customDescription("*Channels_IRQAdr"), DisplayName("*frmChannels_IRQAdr"), TypeConverter(typeof(IRQAdrConverter))]
        public int IRQAdresse
        {
            get
            {
                return this.m_IRQAdresse;
            }
            set
            {
                // 2 to 16 are kept, and setValue writes the value to column 3.
                if (value >= 2 && value <= 16)
                {
                    this.m_IRQAdresse = value;
                }
            }
        }

        [PropertyOrder(15), DisplayName("*frmChannels_AdrArt"), TypeConverter(typeof(AdrArtConverter)), CustomPropertyGrid.customDescription("*Channels_AdrArt")]
        public int AdressierungsArt
        {
            get
            {
                return this.m_AdressierungsArt;
            }
            set
            {
                // 0 to 2 are kept, and setValue writes the value as the whole of column 7.
                if (value >= 0 && value <= 2)
                {
                    this.m_AdressierungsArt = value;
                }
            }
        }

        [Editor(typeof(OPC_ServerList),typeof(UITypeEditor)),PropertyOrder(16), DisplayName("*frmChannels_ServerName"), CustomPropertyGrid.customDescription("*Channels_ServerName")]
        public string ServerName
        {
            get
            {
                return this.m_ServerName;
            }
            set
            {
                // Text longer than c_maxStringLength (60 characters) is dropped silently, and a
                // null value throws NullReferenceException on value.Length. The string setters
                // below follow the same pattern, except DDEServer and DDETopic.
                if (value.Length <= this.c_maxStringLength)
                {
                    this.m_ServerName = value;
                }
            }
        }

        /// <summary>
        /// AuffrischIntervall is stored raw in column 5, the column that Baudrate keeps divided by
        /// 10.
        /// </summary>
        [PropertyOrder(17), CustomPropertyGrid.customDescription("*Channels_AuffrischIntervall"), DisplayName("*frmChannels_AuffrischIntervall")]
        public int AuffrischIntervall
        {
            get
            {
                return this.m_AuffrischIntervall;
            }
            set
            {
                // 0 to 999 are kept, so 1000 leaves the previous value.
                if (value >= 0 && value <= 999)
                {
                    this.m_AuffrischIntervall = value;
                }
            }
        }

        /// <summary>
        /// Kept in the RemoteName entry, like ServerName and RemoteName. Whichever of these
        /// setValue writes last ends up in the record.
        /// </summary>
        [PropertyOrder(18), DisplayName("*frmChannels_PhProjektPfad"), CustomPropertyGrid.customDescription("*Channels_PhProjektPfad")]
        public string PhoenixProjektPfad
        {
            get
            {
                return this.m_PhoenixProjektPfad;
            }
            set
            {
                if (value.Length <= this.c_maxStringLength)
                {
                    this.m_PhoenixProjektPfad = value;
                }
            }
        }

        /// <summary>
        /// Shares m_RemoteName with DDEServer, whose setter has no length check.
        /// </summary>
        [CustomPropertyGrid.customDescription("*Channels_RemoteName"), PropertyOrder(19), DisplayName("*frmChannels_RemoteName")]
        public string RemoteName
        {
            get
            {
                return this.m_RemoteName;
            }
            set
            {
                if (value.Length <= this.c_maxStringLength)
                {
                    this.m_RemoteName = value;
                }
            }
        }

        /// <summary>
        /// ReportName has its own field, but setValue stores it in the same RemoteName entry.
        /// </summary>
        [Editor(typeof(RDLC_CALL), typeof(UITypeEditor)), PropertyOrder(19), CustomPropertyGrid.customDescription("*Channels_ReportName"), DisplayName("*frmChannels_ReportName")]
        public string ReportName
        {
            get
            {
                return this.m_ReportName;
            }
            set
            {
                if (value.Length <= this.c_maxStringLength)
                {
                    this.m_ReportName = value;
                }
            }
        }

        /// <summary>
        /// ClientID, SAPID and SpecialParameter all read and write m_ClientID. setValue stores any
        /// of them in the RemotePort entry.
        /// </summary>
        [CustomPropertyGrid.customDescription("*Channels_ClientID"), DisplayName("*frmChannels_ClientID"), PropertyOrder(20)]
        public string ClientID
        {
            get
            {
                return this.m_ClientID;
            }
            set
            {
                if (value.Length <= this.c_maxStringLength)
                {
                    this.m_ClientID = value;
                }
            }
        }


        /// <summary>
        /// Another name for m_ClientID. Setting it also changes what ClientID and SpecialParameter
        /// return.
        /// </summary>
        [CustomPropertyGrid.customDescription("*Channels_SAP_ID"), DisplayName("*frmChannels_SAP_ID"), PropertyOrder(20)]
        public string SAPID
        {
            get
            {
                return this.m_ClientID;
            }
            set
            {
                if (value.Length <= this.c_maxStringLength)
                {
                    this.m_ClientID = value;
                }
            }
        }
        /// <summary>
        /// A third name for m_ClientID, with the same 60-character limit.
        /// </summary>
        [CustomPropertyGrid.customDescription("*Channels_SP"), DisplayName("*frmChannels_SP"), PropertyOrder(20)]
        public string SpecialParameter
        {
            get
            {
                return this.m_ClientID;
            }
            set
            {
                if (value.Length <= this.c_maxStringLength)
                {
                    this.m_ClientID = value;
                }
            }
        }
        /// <summary>
        /// Shares m_Username with ApiConsumer. setValue writes either one to the Username entry.
        /// </summary>
        [DisplayName("*frmChannels_Username"), CustomPropertyGrid.customDescription("*Channels_Username"), PropertyOrder(30)]
        public string UserName
        {
            get
            {
                return this.m_Username;
            }
            set
            {
                if (value.Length <= this.c_maxStringLength)
                {
                    this.m_Username = value;
                }
            }
        }



        /// <summary>
        /// Another name for m_Username, so setting ApiConsumer also changes UserName.
        /// </summary>
        [CustomPropertyGrid.customDescription("*Channels_ApiConsumer"), DisplayName("*frmChannels_ApiConsumer"), PropertyOrder(30)]
        public string ApiConsumer
        {
            get
            {
                return this.m_Username;
            }
            set
            {
                if (value.Length <= this.c_maxStringLength)
                {
                    this.m_Username = value;
                }
            }
        }

        /// <summary>
        /// Token has its own field, yet setValue writes it to the same Password entry as
        /// PasswordKlartext. The last of the two branches to run decides the stored text.
        /// </summary>
        [DisplayName("*frmChannels_Token"), CustomPropertyGrid.customDescription("*Channels_Token"), PropertyOrder(31)]
        public string Token
        {
            get
            {
                return this.m_Token;
            }
            set
            {
                if (value.Length <= this.c_maxStringLength)
                {
                    this.m_Token = value;
                }
            }
        }

        /// <summary>
        /// A read-only placeholder: the grid shows "..." and the Editor attribute attaches
        /// PasswordInput. setValue matches this property's display text but stores
        /// PasswordKlartext.
        /// </summary>
        [DisplayName("*frmChannels_Password"), Editor(typeof(PasswordInput), typeof(UITypeEditor)), CustomPropertyGrid.customDescription("*Channels_Password"), PropertyOrder(31)]
        public string Password
        {
            get
            {
                return "...";
            }
        }

        /// <summary>
        /// Holds the unmasked password, with the same 60-character limit as the other strings.
        /// </summary>
        public string PasswordKlartext
        {
            get
            {
                return this.m_Password;
            }
            set
            {
                if (value.Length <= this.c_maxStringLength)
                {
                    this.m_Password = value;
                }
            }
        }
        /// <summary>
        /// The constructor does not load m_LoginData, so this returns null until it is set.
        /// setValue writes it to the RemotePort entry.
        /// </summary>
        [CustomPropertyGrid.customDescription("*Channels_LoginData"), DisplayName("*frmChannels_LoginData"), PropertyOrder(19)]
        public string LoginData
        {
            get
            {
                return this.m_LoginData;
            }
            set
            {
                if (value.Length <= this.c_maxStringLength)
                {
                    this.m_LoginData = value;
                }
            }
        }
        /// <summary>
        /// Loaded from the RemotePort entry, with "3671" turned into empty text. setValue writes
        /// the current text back to that entry, so an empty value replaces whatever was stored
        /// there.
        /// </summary>
        [CustomPropertyGrid.customDescription("*Channels_LokalIPAdresse"), DisplayName("*frmChannels_LokalIPAdresse"), PropertyOrder(19)]
        public string LokalIPAdresse
        {
            get
            {
                return this.m_LokalIPAdresse;
            }
            set
            {
                if (value.Length <= this.c_maxStringLength)
                {
                    this.m_LokalIPAdresse = value;
                }
            }
        }

        /// <summary>
        /// Also exposed as DDETopic, without the length check. setValue writes it to the RemotePort
        /// entry under either display name.
        /// </summary>
        [DisplayName("*frmChannels_Port"), CustomPropertyGrid.customDescription("*Channels_Port"), PropertyOrder(20)]
        public string Port
        {
            get
            {
                return this.m_Port;
            }
            set
            {
                if (value.Length <= this.c_maxStringLength)
                {
                    this.m_Port = value;
                }
            }
        }

        /// <summary>
        /// LokalRemotePort has its own field but uses the same RemotePort entry as Port.
        /// </summary>
        [CustomPropertyGrid.customDescription("*Channels_LokRemotePort"), PropertyOrder(21), DisplayName("*frmChannels_LokRemotePort")]
        public string LokalRemotePort
        {
            get
            {
                return this.m_LokalRemotePort;
            }
            set
            {
                if (value.Length <= this.c_maxStringLength)
                {
                    this.m_LokalRemotePort = value;
                }
            }
        }

        /// <summary>
        /// setValue writes Community back trimmed at both ends.
        /// </summary>
        [DisplayName("*frmChannels_Community"), PropertyOrder(21), CustomPropertyGrid.customDescription("*Channels_Community")]
        public string Community
        {
            get
            {
                return this.m_Community;
            }
            set
            {
                if (value.Length <= this.c_maxStringLength)
                {
                    this.m_Community = value;
                }
            }
        }

        /// <summary>
        /// Holds bit 0 of column 7. SaiaSBusÜbertragung and KNXAdressierung are other names for
        /// this field.
        /// </summary>
        [TypeConverter(typeof(ÜbertragungsprotokollConverter)), CustomPropertyGrid.customDescription("*Channels_transmitProt"), DisplayName("*frmChannels_transmitProt"), PropertyOrder(22)]
        public int ÜbertragungsProtokoll
        {
            get
            {
                return this.m_ÜbertragungsProtokoll;
            }
            set
            {
                // 0 or 1 are kept; other values are ignored.
                if (value == 0 || value == 1)
                {
                    this.m_ÜbertragungsProtokoll = value;
                }
            }
        }

        [CustomPropertyGrid.customDescription("*Channels_Kanal1Rate"), PropertyOrder(23), TypeConverter(typeof(KanalRatenConverter)), DisplayName("*frmChannels_Kanal1Rate")]
        public int Kanal1Rate
        {
            get
            {
                return this.m_Kanal1Rate;
            }
            set
            {
                // Accepts any value up to c_kanalratencount (13), negative numbers included, since
                // there is no lower bound.
                if (value <= this.c_kanalratencount)
                {
                    this.m_Kanal1Rate = value;
                }
            }
        }

        [CustomPropertyGrid.customDescription("*Channels_Kanal2Rate"), TypeConverter(typeof(KanalRatenConverter)), PropertyOrder(24), DisplayName("*frmChannels_Kanal2Rate")]
        public int Kanal2Rate
        {
            get
            {
                return this.m_Kanal2Rate;
            }
            set
            {
                // The same rule as Kanal1Rate: up to 13 with no lower bound. setValue writes the
                // value to column 8.
                if (value <= this.c_kanalratencount)
                {
                    this.m_Kanal2Rate = value;
                }
            }
        }

        [CustomPropertyGrid.customDescription("*Channels_timeout"), DisplayName("*frmChannels_timeout"), PropertyOrder(25)]
        public int TimeOut
        {
            get
            {
                return this.m_TimeOut;
            }
            set
            {
                // 0 to c_maxIntValue (32767) are kept, which is the range of the short column it
                // is written to.
                if (value >= 0 && value <= this.c_maxIntValue)
                {
                    this.m_TimeOut = value;
                }
            }
        }

        [CustomPropertyGrid.customDescription("*Channels_ToolTip_Wiederanlauf"), DisplayName("*frmChannels_Wiederanlauf"), PropertyOrder(26)]
        public int Wiederanlauf
        {
            get
            {
                return this.m_WiederAnlauf;
            }
            set
            {
                // The same 0 to 32767 range. setValue stores the value as the whole of column 7.
                if (value >= 0 && value <= this.c_maxIntValue)
                {
                    this.m_WiederAnlauf = value;
                }
            }
        }

        [DisplayName("*frmChannels_MPIAdrCard"), TypeConverter(typeof(AdrConverter)), CustomPropertyGrid.customDescription("*Channels_MPIAdrCard"), PropertyOrder(27)]
        public int MPIAdresseCard
        {
            get
            {
                return this.m_MPIAdresseCard;
            }
            set
            {
                // 0 to 31 are kept, and setValue stores the value as the whole of column 7.
                if (value >= 0 && value <= 31)
                {
                    this.m_MPIAdresseCard = value;
                }
            }
        }

        /// <summary>
        /// DeviceName is kept in the RemoteName entry, like ServerName.
        /// </summary>
        [CustomPropertyGrid.customDescription("*Channels_DeviceName"), DisplayName("*frmChannels_DeviceName"), PropertyOrder(28)]
        public string DeviceName
        {
            get
            {
                return this.m_DeviceName;
            }
            set
            {
                if (value.Length <= this.c_maxStringLength)
                {
                    this.m_DeviceName = value;
                }
            }
        }

        [PropertyOrder(29), CustomPropertyGrid.customDescription("*Channels_S7-Typ"), TypeConverter(typeof(S7TypConverter)), DisplayName("*frmChannels_S7-Typ")]
        public int S7Typ
        {
            get
            {
                return this.m_S7Typ;
            }
            set
            {
                // 0 or 1 are kept, and setValue writes the value as the whole of column 7.
                if (value == 0 || value == 1)
                {
                    this.m_S7Typ = value;
                }
            }
        }

        [DisplayName("*frmChannels_verbNr"), CustomPropertyGrid.customDescription("*Channels_verbNr"), PropertyOrder(30)]
        public int VerbindungsNr
        {
            get
            {
                return this.m_VerbindungsNr;
            }
            set
            {
                // 0 to 32767 are kept. setValue writes the value to column 1, the column
                // SchnittstellenNr and PortAdresse also use.
                if (value >= 0 && value <= this.c_maxIntValue)
                {
                    this.m_VerbindungsNr = value;
                }
            }
        }

        /// <summary>
        /// ReadWritePort uses the RemotePort entry.
        /// </summary>
        [CustomPropertyGrid.customDescription("*Channels_ReadWritePort"), DisplayName("*frmChannels_ReadWritePort"), PropertyOrder(31)]
        public string ReadWritePort
        {
            get
            {
                return this.m_ReadWritePort;
            }
            set
            {
                if (value.Length <= this.c_maxStringLength)
                {
                    this.m_ReadWritePort = value;
                }
            }
        }

        /// <summary>
        /// Text such as the default "3/2", kept in the RemotePort entry as typed.
        /// </summary>
        [DisplayName("*frmChannels_TSAP"), PropertyOrder(32), TypeConverter(typeof(TSAPConverter)), CustomPropertyGrid.customDescription("*Channels_TSAP")]
        public string TSAP
        {
            get
            {
                return this.m_TSAP;
            }
            set
            {
                if (value.Length <= this.c_maxStringLength)
                {
                    this.m_TSAP = value;
                }
            }
        }

        [TypeConverter(typeof(StationsNrConverter)), PropertyOrder(33), CustomPropertyGrid.customDescription("*Channels_StatNr"), DisplayName("*frmChannels_StatNr")]
        public int StationsNr
        {
            get
            {
                return this.m_StationsNr;
            }
            set
            {
                // 0 to 255 are kept, and setValue writes the value to column 3.
                if (value >= 0 && value <= 255)
                {
                    this.m_StationsNr = value;
                }
            }
        }

        [DisplayName("*frmChannels_PPIAdr"), TypeConverter(typeof(AdrConverter)), PropertyOrder(34), CustomPropertyGrid.customDescription("*Channels_PPIAdr")]
        public int PPIAdresse
        {
            get
            {
                return this.m_PPIAdr;
            }
            set
            {
                // 0 to 31 are kept, and setValue writes the value as the whole of column 7.
                if (value >= 0 && value <= 31)
                {
                    this.m_PPIAdr = value;
                }
            }
        }

        /// <summary>
        /// Another name for RemoteName with no length check, so a null value is stored instead of
        /// throwing.
        /// </summary>
        [CustomPropertyGrid.customDescription("*Channels_DDEServer"), PropertyOrder(35), DisplayName("*frmChannels_DDEServer")]
        public string DDEServer
        {
            get
            {
                return this.m_RemoteName;
            }
            set
            {
                this.m_RemoteName = value;
            }
        }

        /// <summary>
        /// Another name for Port. setValue's DDETopic branch writes Port to the RemotePort entry.
        /// </summary>
        [CustomPropertyGrid.customDescription("*Channels_DDETopic"), PropertyOrder(36), DisplayName("*frmChannels_DDETopic")]
        public string DDETopic
        {
            get
            {
                return this.m_Port;
            }
            set
            {
                this.m_Port = value;
            }
        }

        /// <summary>
        /// Always returns "...", and the attached IniFileEditor handles edits. No branch of
        /// setValue matches this property's display text.
        /// </summary>
        [Editor(typeof(IniFileEditor),typeof(UITypeEditor)), customDescription("*Channels_ExtendedSettings"), DisplayName("*frmChannels_INIFile"), PropertyOrder(37)]
        public string ExtendedSettings
        {
            get
            {
                return "...";
            }
        }

        /// <summary>
        /// Always returns "...". setValue matches its display text in the ClientID branch and
        /// stores ClientID.
        /// </summary>
        [PropertyOrder(37),Editor(typeof(OPC_UA_CALL),typeof(UITypeEditor)), CustomPropertyGrid.customDescription("*Channels_OPCExtendedSettings"), DisplayName("*frmChannels_OPCINIFile")]
        public string OPC_ExtendedSettings
        {
            get
            {
                return "...";
            }
        }

        /// <summary>
        /// PropertyOrder 0 puts the alias first. It has no length check and is stored in its own
        /// Channel_Alias_Name array.
        /// </summary>
        [PropertyOrder(0),DisplayName("*frmChannels_Channel_Alias_Name"), CustomPropertyGrid.customDescription("*Channels_Channel_Alias_Name")]
        public string Channel_Alias_Name
        {
            get
            {
                return this.m_Channel_Alias_Name;
            }
            set
            {
                this.m_Channel_Alias_Name = value;
            }
        }

        /// <summary>
        /// Reads and writes m_FXTyp with no check, which lets setToDefaults store 2 for driver 26.
        /// In setValue, 2 sets bit 1 of column 7, 0 clears it, and 1 writes nothing.
        /// </summary>
        [PropertyOrder(38),TypeConverter(typeof(MTCPTypConverter)),DisplayName("*frmChannels_MTCPTyp"), CustomPropertyGrid.customDescription("*Channels_MTCPTyp")]
        public int MTCPTyp
        {
            get
            {
                return this.m_FXTyp;
            }
            set
            {
                this.m_FXTyp = value;
            }
        }
        /// <summary>
        /// A third name for m_ÜbertragungsProtokoll. setValue's SAIA branch also changes Baudrate
        /// for drivers 13, 46, 76 and 96.
        /// </summary>
        [TypeConverter(typeof(SaiaSBusConverter))]
        [DisplayName("*frmChannels_transmitProtSAIA")]
        [CustomPropertyGrid.customDescription("*Channels_transmitProtSAIA"), PropertyOrder(22)]
        public int SaiaSBusÜbertragung
        {
            get
            {
                return this.m_ÜbertragungsProtokoll;
            }
            set
            {
                // Only 0 and 1 reach the field. Any other value falls out of the switch and is
                // ignored.
                switch (value)
                {
                    case 0:
                    case 1:
                    this.m_ÜbertragungsProtokoll = value;
                    return;
                }
            }
        }
        /// <summary>
        /// The same field and the same 0-or-1 rule. setValue handles it in the
        /// ÜbertragungsProtokoll branch.
        /// </summary>
        [DisplayName("*frmChannels_KNXAdressierung")]
        [CustomPropertyGrid.customDescription("*Channels_KNXAdressierung"), PropertyOrder(22)]
        [TypeConverter(typeof(KNXAdressierungConverter))]
        public int KNXAdressierung
        {
            get
            {
                return this.m_ÜbertragungsProtokoll;
            }
            set
            {
                switch (value)
                {
                    case 0:
                    case 1:
                    this.m_ÜbertragungsProtokoll = value;
                    return;
                }
            }
        }

        /// <summary>
        /// Lists each distinct nonzero driver number of the global project, in order of first
        /// appearance. It scans rows 0 to 7 and, when GetChannelCount returns more than 18, rows 19
        /// up to count - 1; rows 8 to 18 are not read. Text in RemoteName[8] adds 0 instead. For
        /// example, column 0 values 26, 0, 26, 41 in rows 0 to 3 give [26, 41].
        /// </summary>
        public static List<int> GetUsedVKMs()
        {
            List<int> ret = new List<int>();

            // With RemoteName null no row is read at all, Kanal included, and the list comes back
            // empty.
            if(GlobalFile.glbProject.RemoteName != null)
            {
                for(int i = 0; i <= 7; i++)
                {
                    int dranetra = GlobalFile.glbProject.Kanal[i, 0];
                    // 0 is skipped here, and Contains keeps each number once. The short from Kanal
                    // widens to int for the list.
                    if(dranetra != 0 && ret.Contains(dranetra) == false)
                    {
                        ret.Add(dranetra);
                    }//end if dranetra...
                }//end for i...
                // The length check guards index 8 before it is read.
                if(GlobalFile.glbProject.RemoteName.Length >= 9)
                {
                    if(GlobalFile.glbProject.RemoteName[8] != null)
                    {
                        string remNr = GlobalFile.glbProject.RemoteName[8].Trim();
                        // Row 8's column 0 is not consulted. Non-blank text in its RemoteName adds
                        // 0, and only once thanks to Contains.
                        if(string.Compare(remNr, string.Empty) != 0 && ret.Contains(0) == false)
                        {
                            ret.Add(0);
                        }
                    }
                }
                int channelcount = GlobalFile.GetChannelCount();
                // With a count of 20 the loop reads only row 19. With a count of 18 or less
                // nothing beyond row 7 is read.
                if(channelcount > 18)
                {
                    for(int i = 19; i <= channelcount - 1; i++)
                    {
                        int dranetra = GlobalFile.glbProject.Kanal[i, 0];
                        if(dranetra != 0 && ret.Contains(dranetra) == false)
                        {
                            ret.Add(dranetra);
                        }//end if dranetra...
                    }//end for i...
                }
            }//end if Remote name...

            return ret;
        }//end getUsedVKMs...

        /// <summary>
        /// Drivers 57, 64 and 103 share the .NET assemblies of drivers 41, 59 and 0. Every other
        /// number maps directly, for example 88 to "DRANETRA_88.dll". This method never checks whether
        /// the file exists.
        /// </summary>
        public static string getDRANETRAFilenameDotNet(int Nr)
        {
            switch (Nr)
            {
                case 57:
                    return "DRANETRA_41.dll";
                case 64:
                    return "DRANETRA_59.dll";                    
                case 103:
                    return "DRANETRA_0.dll";                    
                default:
                    // No padding is added, so 5 becomes "DRANETRA_5.dll" and 112 becomes
                    // "DRANETRA_112.dll".
                    return "DRANETRA_" + Nr.ToString() + ".dll";
            }
        }

        /// <summary>
        /// Returns "" for numbers with no driver file here. Several numbers share one file: 41, 57
        /// and 60 use DRANETRA_WAGO.exe, and 59 and 64 use DRANETRA_AD80.exe.
        /// </summary>
        public static string GetDRANETRAFilename(int NR)
        {
            string result = "";
            switch (NR)
            {
                // Extensions differ in type and letter case (.exe, .DLL, .dll, .Exe, .EXE), and
                // each string is returned exactly as written.
                case 1:
                    result = "DRANETRA_MMAJ.exe";
                    break;
                case 2:
                    result = "DRANETRA_MFXP.exe";
                    break;
                case 3:
                    result = "DRANETRA_MAPG.DLL";
                    break;
                case 4:
                    result = "DRANETRA_MATS.DLL";
                    break;
                case 5:
                    result = "DRANETRA_S5PG.exe";
                    break;
                case 6:
                    result = "DRANETRA1S7EX.DLL";
                    break;
                case 7:
                    result = "DRANETRA1PL45.DLL";
                    break;
                case 8:
                    result = "DRANETRA1ARCO.dll";
                    break;
                case 9:
                    result = "DRANETRA1BK5D.dll";
                    break;
                case 11:
                    result = "DRANETRA_3964.exe";
                    break;
                case 12:
                    result = "DRANETRA_OPC.exe";
                    break;
                case 13:
                    result = "DRANETRA1SASB.dll";
                    break;
                case 14:
                    result = "DRANETRA1DPCM.dll";
                    break;
                case 15:
                    result = "DRANETRA1TWIN.dll";
                    break;
                case 16:
                    result = "DRANETRA1PHWX.dll";
                    break;
                case 17:
                    result = "DRANETRA_MVMC.dll";
                    break;
                case 18:
                    result = "DRANETRA1DK80.dll";
                    break;
                case 19:
                    result = "DRANETRA1ODBC.dll";
                    break;
                case 20:
                    result = "DRANETRA_PCOS.exe";
                    break;
                case 21:
                    result = "DRANETRA1DPC2.DLL";
                    break;
                case 22:
                    result = "DRANETRA_SFMS.dll";
                    break;
                case 23:
                    result = "DRANETRA1FTP1.dll";
                    break;
                case 24:
                    result = "DRANETRA1KoPj.dll";
                    break;
                case 25:
                    result = "Dranetra_HTCP.exe";
                    break;
                case 26:
                    result = "DRANETRA1MTCP.dll";
                    break;
                case 27:
                    result = "DRANETRA1WNAC.dll";
                    break;
                case 28:
                    result = "Dranetra_HAED.exe";
                    break;
                case 29:
                    result = "Dranetra_PiPx.exe";
                    break;
                case 30:
                    result = "Dranetra_S7IP.exe";
                    break;
                case 31:
                    result = "DRANETRA_W61x.exe";
                    break;
                case 32:
                    result = "DRANETRA1WTEA.dll";
                    break;
                case 33:
                    result = "Dranetra_EntS.exe";
                    break;
                case 34:
                    result = "DRANETRA_PCIO.dll";
                    break;
                case 35:
                    result = "DRANETRA1HSSE.dll";
                    break;
                case 36:
                    result = "Dranetra_A135.dll";
                    break;
                case 37:
                    result = "DRANETRA_S7DS.exe";
                    break;
                case 38:
                    result = "DRANETRA_CANB.exe";
                    break;
                case 41:
                    result = "DRANETRA_WAGO.exe";
                    break;
                case 42:
                    result = "DRANETRA1OTCP.dll";
                    break;
                case 43:
                    result = "Dranetra_IDMR.dll";
                    break;
                case 44:
                    result = "Dranetra1HITA.dll";
                    break;
                case 45:
                    result = "DRANETRA_MPCI.dll";
                    break;
                case 46:
                    result = "Dranetra_MLAN.exe";
                    break;
                case 47:
                    result = "Dranetra1SW20.dll";
                    break;
                case 48:
                    result = "Dranetra_MWS5.dll";
                    break;
                case 49:
                    result = "Dranetra_ALMO.exe";
                    break;
                case 50:
                    result = "Dranetra_MODB.exe";
                    break;
                case 51:
                    result = "DRANETRA1S7PD.dll";
                    break;
                case 52:
                    result = "Dranetra_NOVS.exe";
                    break;
                case 53:
                    result = "Dranetra_ABSP.exe";
                    break;
                case 54:
                    result = "Dranetra_GHH.exe";
                    break;
                case 55:
                    result = "DRANETRA_KEB.exe";
                    break;
                case 56:
                    result = "Dranetra_IBHNET.exe";
                    break;
                case 57:
                    result = "DRANETRA_WAGO.exe";
                    break;
                case 58:
                    result = "Dranetra_COLC.exe";
                    break;
                case 59:
                    result = "DRANETRA_AD80.exe";
                    break;
                case 60:
                    result = "DRANETRA_WAGO.exe";
                    break;
                case 61:
                    result = "DRANETRA_SASC.Exe";
                    break;
                case 62:
                    result = "DRANETRA_AD40.exe";
                    break;
                case 63:
                    result = "DRANETRA_MODP.exe";
                    break;
                case 64:
                    result = "DRANETRA_AD80.exe";
                    break;
                case 65:
                    result = "DRANETRA_S7IS.exe";
                    break;
                case 66:
                    result = "DRANETRA_DUERR.Exe";
                    break;
                case 67:
                    result = "DRANETRA_IBSL.Exe";
                    break;
                case 68:
                    result = "DRANETRA_AEGA.Exe";
                    break;
                case 69:
                    result = "DRANETRA_BLP1.exe";
                    break;
                case 70:
                    result = "DRANETRA_ATCP.EXE";
                    break;
                case 71:
                    result = "DRANETRA_S7HMI.exe";
                    break;
                case 72:
                    result = "DRANETRA_S7PPI.exe";
                    break;
                case 73:
                    result = "DRANETRA_NGFK.Exe";
                    break;
                case 75:
                    result = "DRANETRA_PSG2.exe";
                    break;
                // Numbers 10, 39, 40 and 74, every number from 76 up, 0 and negative numbers fall
                // through to here and get empty text.
                default:
                    result = "";
                    break;
            }
            return result;
        }

        /// <summary>
        /// Returns "-" for numbers without a name. 0 and 998 use localised texts, while all other
        /// names are fixed strings that DRANETRANameToNumber compares against.
        /// </summary>
        public static string DRANETRANumberToName(int dranetraNr)
        {
            int dranetraNr2 = dranetraNr;
            switch (dranetraNr2)
            {
                // The localised "unused" text must stay paired with the first test in
                // DRANETRANameToNumber.
                case 0: return GlobalFile.Language.GetString("*frmChannels_Channel_unbenutzt");
                case 1: return "Melsec AJ71C24";
                case 2: return "MELSEC FX PG-Schnittstelle";
                case 3: return "MELSEC Ax PG-Schnittstelle";
                case 4: return "MATSUSHITA MC, FP1-10";
                case 5: return "SIMATIC S5 AS511 (PG)";
                case 6: return "Siemens S7 MPI-Adapter";
                case 7: return "IBH Soft SPS";
                case 8: return "S5 ARCOM (Arcnet)";
                case 9: return "BERTHEL K5 (DPR)";
                case 10: return "HBT Gercom";
                case 11: return "3964 (R)";
                case 12: return "OPC-Client";
                case 13: return "SAIA S-Bus";
                case 14: return "Digitec PCM 100";
                case 15: return "Beckhoff TWINCAT";
                case 16: return "Phoenix PC WORX";
                case 17: return "Micro Design";
                case 18: return "Mesomatic DK 800";
                case 19: return "ODBC-DB";
                case 20: return "COSMOS Plueth";
                case 21: return "Digitec PCM 200";
                case 22: return "Softing Profiboard FMS";
                case 23: return "FTP";
                case 24: return "Kodak Ektapro P-COM";
                case 25: return "S5/S7 Ethernet (Inat/Helmholz)";
                case 26: return "Melsec TCP/IP";
                case 27: return "SIMATIC WinAC";
                case 28: return "HBM AED";
                case 29: return "Pilz Px 30/120";
                case 30: return "Siemens S7 Ethernet";
                case 31: return "West 61 XX";
                case 32: return "W&T E/A-Server (TCP/IP)";
                case 33: return "Entrelec Schiele";
                case 34: return "PC I/O-Karte";
                case 35: return "S7-216 (HSSE)";
                case 36: return "Woehrle Soft-SPS A135";
                case 37: return "SIMATIC S7 MPI-Bridge";
                case 38: return "ESD CANBUS NovoTron";
                case 39: return "6SM1 (3964 R)";
                case 40: return "S7 ARCOM (Arcnet)";
                case 41: return "Modbus over TCP/IP";
                case 42: return "OEM TCP/IP";
                case 43: return "Indramat";
                case 44: return "Hitachi H-Series";
                case 45: return "S7 MPI-Card (Woehrle)";
                case 46: return "Maguire MLAN";
                case 47: return "Soehnle S20";
                case 48: return "Reinhardt MWS5";
                case 49: return "Messstation ALMO3";
                case 50: return "MODBUS";
                case 51: return "Siemens SIMATIC S7 PRODAVE";
                case 52: return "NovoTron RS 232";
                case 53: return "ABS-SMG";
                case 54: return "GHH";
                case 55: return "KEB DIN 66019";
                case 56: return "S7 IBH-Net (IBH-Link)";
                case 57: return "Wago Ethernet";
                case 58: return "Colortronic CDS";
                case 59: return "ADAM 8000 Ethernet";
                case 60: return "ADAM 6000 Ethernet";
                case 61: return "ASCII seriell";
                case 62: return "ADAM 4000/5000";
                case 63: return "MODBUS Plus";
                case 64: return "Siemens S7 Ethernet Fetch/Write";
                case 65: return "Siemens S7 Ethernet ISO on TCP (RFC 1006)";
                case 66: return "Duerr";
                case 67: return "S7 Interbus Slave";
                case 68: return "AEG A120/A250";
                case 69: return "BRAN-LUEBBE - PP1";
                case 70: return "ASCII TCP/IP";
                case 71: return "Siemens Simatic S7 HMI-Adapter";
                case 72: return "Siemens Simatic S7-200 PPI-Adapter";
                case 73: return "Nagel FK 80/100";
                case 74: return "Allen Bradley DF1";
                case 75: return "PSG-II";
                case 76: return "LUXMATE BMS";
                case 77: return "LITENET";
                case 78: return "Rayonic Universal Ethernet Interface";
                case 79: return "ASCII UDP";
                case 80: return "VTP-IC-IO-Interface";
                case 81: return "KNX-IP";
                case 82: return "OMRON HOST LINK";
                case 83: return "GeCo-IO-Interface";
                case 84: return "MBUS";
                case 85: return "EATON easyCom";
                case 86: return "digitalSTROM";
                case 87: return "SNMP";
                case 88: return "BACnet";
                case 89: return "MQTT Client";
                case 90: return "OPC UA Client";
                case 91: return "Honeywell MB Secure ISOM";
                case 92: return "REST SAP RFC";
                case 93: return "REST VIDEO";
                case 94: return "Zumtobel LITECOM";
                case 95: return "MAX! Cube";
                case 96: return "DESCON TROL";
                case 97: return "LumaSense EZHub";
                // The doubled backslash in the literal yields a single backslash, and
                // DRANETRANameToNumber compares against the same literal.
                case 98: return "CALROZO TCP\\IP";
                case 99: return "DDE-Direkt";
                // 100 and 101 have no case and return "-".
                case 102: return "RDLC";
                case 103: return "CALLARO TCP";
                case 104: return "SAP Connector";
                case 105: return "Allen Bradley Ethernet DF1";
                case 106: return "Allen-Bradley Logix 5000 EtherNet/IP";
                case 107: return "Kostal PIKO Wechselrichter";
                case 108: return "Vanderbilt SPC FlexC";
                case 109: return "Bicker UPSI";
                case 110: return "CALLARO X64";
                // 111 has no case either and returns "-".
                case 112: return "ABI MC 1500";
                case 113: return "Siveillance Intrusion PRO/ADV";
                case 114: return "EBMPAPST EC-Control";
                // 998 is the only number above 114 with a name. It comes from the language
                // resources, so its text changes with the language.
                case 998: return GlobalFile.Language.GetString("*frmChannels_VOKTCPIP");
            }
            return "-";
        }
        /// <summary>
        /// Reverses DRANETRANumberToName by comparing against each name in order; the first match wins.
        /// The final third argument of CompareString is false, so the comparison is case-sensitive.
        /// Unknown names return -1.
        /// </summary>
        public static int DRANETRANameToNumber(string dranetraName)
        {
            string a = dranetraName;
            // The localised text for 0 is tested before any fixed name. If it ever equals a fixed
            // name, this test returns 0 first.
            if (Operators.CompareString(a, GlobalFile.Language.GetString("*frmChannels_Channel_unbenutzt"), false) == 0)
            {
                return 0;
            }
            if (Operators.CompareString(a, "Melsec AJ71C24", false) == 0)
            {
                return 1;
            }
            if (Operators.CompareString(a, "MELSEC FX PG-Schnittstelle", false) == 0)
            {
                return 2;
            }
            if (Operators.CompareString(a, "MELSEC Ax PG-Schnittstelle", false) == 0)
            {
                return 3;
            }
            if (Operators.CompareString(a, "MATSUSHITA MC, FP1-10", false) == 0)
            {
                return 4;
            }
            if (Operators.CompareString(a, "SIMATIC S5 AS511 (PG)", false) == 0)
            {
                return 5;
            }
            if (Operators.CompareString(a, "Siemens S7 MPI-Adapter", false) == 0)
            {
                return 6;
            }
            if (Operators.CompareString(a, "IBH Soft SPS", false) == 0)
            {
                return 7;
            }
            if (Operators.CompareString(a, "S5 ARCOM (Arcnet)", false) == 0)
            {
                return 8;
            }
            if (Operators.CompareString(a, "BERTHEL K5 (DPR)", false) == 0)
            {
                return 9;
            }
            if (Operators.CompareString(a, "HBT Gercom", false) == 0)
            {
                return 10;
            }
            if (Operators.CompareString(a, "3964 (R)", false) == 0)
            {
                return 11;
            }
            if (Operators.CompareString(a, "OPC-Client", false) == 0)
            {
                return 12;
            }
            if (Operators.CompareString(a, "SAIA S-Bus", false) == 0)
            {
                return 13;
            }
            if (Operators.CompareString(a, "Digitec PCM 100", false) == 0)
            {
                return 14;
            }
            if (Operators.CompareString(a, "Beckhoff TWINCAT", false) == 0)
            {
                return 15;
            }
            if (Operators.CompareString(a, "Phoenix PC WORX", false) == 0)
            {
                return 16;
            }
            if (Operators.CompareString(a, "Micro Design", false) == 0)
            {
                return 17;
            }
            if (Operators.CompareString(a, "Mesomatic DK 800", false) == 0)
            {
                return 18;
            }
            if (Operators.CompareString(a, "ODBC-DB", false) == 0)
            {
                return 19;
            }
            if (Operators.CompareString(a, "COSMOS Plueth", false) == 0)
            {
                return 20;
            }
            if (Operators.CompareString(a, "Digitec PCM 200", false) == 0)
            {
                return 21;
            }
            if (Operators.CompareString(a, "Softing Profiboard FMS", false) == 0)
            {
                return 22;
            }
            if (Operators.CompareString(a, "FTP", false) == 0)
            {
                return 23;
            }
            if (Operators.CompareString(a, "Kodak Ektapro P-COM", false) == 0)
            {
                return 24;
            }
            if (Operators.CompareString(a, "S5/S7 Ethernet (Inat/Helmholz)", false) == 0)
            {
                return 25;
            }
            if (Operators.CompareString(a, "Melsec TCP/IP", false) == 0)
            {
                return 26;
            }
            if (Operators.CompareString(a, "SIMATIC WinAC", false) == 0)
            {
                return 27;
            }
            if (Operators.CompareString(a, "HBM AED", false) == 0)
            {
                return 28;
            }
            if (Operators.CompareString(a, "Pilz Px 30/120", false) == 0)
            {
                return 29;
            }
            if (Operators.CompareString(a, "Siemens S7 Ethernet", false) == 0)
            {
                return 30;
            }
            if (Operators.CompareString(a, "West 61 XX", false) == 0)
            {
                return 31;
            }
            if (Operators.CompareString(a, "W&T E/A-Server (TCP/IP)", false) == 0)
            {
                return 32;
            }
            if (Operators.CompareString(a, "Entrelec Schiele", false) == 0)
            {
                return 33;
            }
            if (Operators.CompareString(a, "PC I/O-Karte", false) == 0)
            {
                return 34;
            }
            if (Operators.CompareString(a, "S7-216 (HSSE)", false) == 0)
            {
                return 35;
            }
            if (Operators.CompareString(a, "Woehrle Soft-SPS A135", false) == 0)
            {
                return 36;
            }
            if (Operators.CompareString(a, "SIMATIC S7 MPI-Bridge", false) == 0)
            {
                return 37;
            }
            if (Operators.CompareString(a, "ESD CANBUS NovoTron", false) == 0)
            {
                return 38;
            }
            if (Operators.CompareString(a, "6SM1 (3964 R)", false) == 0)
            {
                return 39;
            }
            if (Operators.CompareString(a, "S7 ARCOM (Arcnet)", false) == 0)
            {
                return 40;
            }
            if (Operators.CompareString(a, "Modbus over TCP/IP", false) == 0)
            {
                return 41;
            }
            if (Operators.CompareString(a, "OEM TCP/IP", false) == 0)
            {
                return 42;
            }
            if (Operators.CompareString(a, "Indramat", false) == 0)
            {
                return 43;
            }
            if (Operators.CompareString(a, "Hitachi H-Series", false) == 0)
            {
                return 44;
            }
            if (Operators.CompareString(a, "S7 MPI-Card (Woehrle)", false) == 0)
            {
                return 45;
            }
            if (Operators.CompareString(a, "Maguire MLAN", false) == 0)
            {
                return 46;
            }
            if (Operators.CompareString(a, "Soehnle S20", false) == 0)
            {
                return 47;
            }
            if (Operators.CompareString(a, "Reinhardt MWS5", false) == 0)
            {
                return 48;
            }
            if (Operators.CompareString(a, "Messstation ALMO3", false) == 0)
            {
                return 49;
            }
            if (Operators.CompareString(a, "MODBUS", false) == 0)
            {
                return 50;
            }
            if (Operators.CompareString(a, "Siemens SIMATIC S7 PRODAVE", false) == 0)
            {
                return 51;
            }
            if (Operators.CompareString(a, "NovoTron RS 232", false) == 0)
            {
                return 52;
            }
            if (Operators.CompareString(a, "ABS-SMG", false) == 0)
            {
                return 53;
            }
            if (Operators.CompareString(a, "GHH", false) == 0)
            {
                return 54;
            }
            if (Operators.CompareString(a, "KEB DIN 66019", false) == 0)
            {
                return 55;
            }
            if (Operators.CompareString(a, "S7 IBH-Net (IBH-Link)", false) == 0)
            {
                return 56;
            }
            if (Operators.CompareString(a, "Wago Ethernet", false) == 0)
            {
                return 57;
            }
            if (Operators.CompareString(a, "Colortronic CDS", false) == 0)
            {
                return 58;
            }
            if (Operators.CompareString(a, "ADAM 8000 Ethernet", false) == 0)
            {
                return 59;
            }
            if (Operators.CompareString(a, "ADAM 6000 Ethernet", false) == 0)
            {
                return 60;
            }
            if (Operators.CompareString(a, "ASCII seriell", false) == 0)
            {
                return 61;
            }
            if (Operators.CompareString(a, "ADAM 4000/5000", false) == 0)
            {
                return 62;
            }
            if (Operators.CompareString(a, "MODBUS Plus", false) == 0)
            {
                return 63;
            }
            if (Operators.CompareString(a, "Siemens S7 Ethernet Fetch/Write", false) == 0)
            {
                return 64;
            }
            if (Operators.CompareString(a, "Siemens S7 Ethernet ISO on TCP (RFC 1006)", false) == 0)
            {
                return 65;
            }
            if (Operators.CompareString(a, "Duerr", false) == 0)
            {
                return 66;
            }
            if (Operators.CompareString(a, "S7 Interbus Slave", false) == 0)
            {
                return 67;
            }
            if (Operators.CompareString(a, "AEG A120/A250", false) == 0)
            {
                return 68;
            }
            if (Operators.CompareString(a, "BRAN-LUEBBE - PP1", false) == 0)
            {
                return 69;
            }
            if (Operators.CompareString(a, "ASCII TCP/IP", false) == 0)
            {
                return 70;
            }
            if (Operators.CompareString(a, "Siemens Simatic S7 HMI-Adapter", false) == 0)
            {
                return 71;
            }
            if (Operators.CompareString(a, "Siemens Simatic S7-200 PPI-Adapter", false) == 0)
            {
                return 72;
            }
            if (Operators.CompareString(a, "Nagel FK 80/100", false) == 0)
            {
                return 73;
            }
            if (Operators.CompareString(a, "Allen Bradley DF1", false) == 0)
            {
                return 74;
            }
            if (Operators.CompareString(a, "PSG-II", false) == 0)
            {
                return 75;
            }
            if (Operators.CompareString(a, "LUXMATE BMS", false) == 0)
            {
                return 76;
            }
            if (Operators.CompareString(a, "LITENET", false) == 0)
            {
                return 77;
            }
            if (Operators.CompareString(a, "Rayonic Universal Ethernet Interface", false) == 0)
            {
                return 78;
            }
            if (Operators.CompareString(a, "ASCII UDP", false) == 0)
            {
                return 79;
            }
            if (Operators.CompareString(a, "VTP-IC-IO-Interface", false) == 0)
            {
                return 80;
            }
            if (Operators.CompareString(a, "KNX-IP", false) == 0)
            {
                return 81;
            }
            if (Operators.CompareString(a, "OMRON HOST LINK", false) == 0)
            {
                return 82;
            }
            if (Operators.CompareString(a, "GeCo-IO-Interface", false) == 0)
            {
                return 83;
            }
            if (Operators.CompareString(a, "MBUS", false) == 0)
            {
                return 84;
            }
            if (Operators.CompareString(a, "EATON easyCom", false) == 0)
            {
                return 85;
            }
            if (Operators.CompareString(a, "digitalSTROM", false) == 0)
            {
                return 86;
            }
            if (Operators.CompareString(a, "SNMP", false) == 0)
            {
                return 87;
            }
            if (Operators.CompareString(a, "BACnet", false) == 0)
            {
                return 88;
            }
            if (Operators.CompareString(a, "MQTT Client", false) == 0)
            {
                return 89;
            }
            if (Operators.CompareString(a, "OPC UA Client", false) == 0)
            {
                return 90;
            }
            if (Operators.CompareString(a, "Honeywell MB Secure ISOM", false) == 0)
            {
                return 91;
            }
            if (Operators.CompareString(a, "REST SAP RFC", false) == 0)
            {
                return 92;
            }
            if (Operators.CompareString(a, "REST VIDEO", false) == 0)
            {
                return 93;
            }
            if (Operators.CompareString(a, "Zumtobel LITECOM", false) == 0)
            {
                return 94;
            }
            if (Operators.CompareString(a, "MAX! Cube", false) == 0)
            {
                return 95;
            }
            if (Operators.CompareString(a, "DESCON TROL", false) == 0)
            {
                return 96;
            }
            if (Operators.CompareString(a, "LumaSense EZHub", false) == 0)
            {
                return 97;
            }
            if (Operators.CompareString(a, "CALROZO TCP\\IP", false) == 0)
            {
                return 98;
            }
            if (Operators.CompareString(a, "DDE-Direkt", false) == 0)
            {
                return 99;
            }
            if (Operators.CompareString(a, "RDLC", false) == 0)
            {
                return 102;
            }
            if (Operators.CompareString(a, "CALLARO TCP", false) == 0)
            {
                return 103;
            }
            if (Operators.CompareString(a, "SAP Connector", false) == 0)
            {
                return 104;
            }
            if (Operators.CompareString(a, "Allen Bradley Ethernet DF1", false) == 0)
            {
                return 105;
            }
            if (Operators.CompareString(a, "Allen-Bradley Logix 5000 EtherNet/IP", false) == 0)
            {
                return 106;
            }
            if (Operators.CompareString(a, "Kostal PIKO Wechselrichter", false) == 0)
            {
                return 107;
            }
            if (Operators.CompareString(a, "Vanderbilt SPC FlexC", false) == 0)
            {
                return 108;
            }
            if (Operators.CompareString(a, "Bicker UPSI", false) == 0)
            {
                return 109;
            }
            if (Operators.CompareString(a, "CALLARO X64", false) == 0)
            {
                return 110;
            }
            if (Operators.CompareString(a, "ABI MC 1500", false) == 0)
            {
                return 112;
            }
            if (Operators.CompareString(a, "Siveillance Intrusion PRO/ADV", false) == 0)
            {
                return 113;
            }
            if (Operators.CompareString(a, "EBMPAPST EC-Control", false) == 0)
            {
                return 114;
            }
            // The last six tests use localised texts and return 9 to 14, numbers that fixed names
            // above also return. A fixed name that matches earlier wins. The text
            // DRANETRANumberToName gives for 998 comes back here as 9.
            if (Operators.CompareString(a, GlobalFile.Language.GetString("*frmChannels_VOKTCPIP"), false) == 0)
            {
                return 9;
            }
            if (Operators.CompareString(a, GlobalFile.Language.GetString("*frmChannels_DDE"), false) == 0)
            {
                return 10;
            }
            if (Operators.CompareString(a, GlobalFile.Language.GetString("*frmChannels_VDFIntern"), false) == 0)
            {
                return 11;
            }
            if (Operators.CompareString(a, GlobalFile.Language.GetString("*Channelname_FiFo"), false) == 0)
            {
                return 12;
            }
            if (Operators.CompareString(a, GlobalFile.Language.GetString("*Channelname_Remanent"), false) == 0)
            {
                return 13;
            }
            if (Operators.CompareString(a, GlobalFile.Language.GetString("*Channelname_DBConnection"), false) == 0)
            {
                return 14;
            }
            // Text that matches none of the tests gives -1.
            return -1;
        }

        //Kanal default setzen
        public void setToDefaults()
        {
            // Applies the defaults of the current driver through the property setters, so range
            // and length checks still apply, and fields a case does not name keep their values.
            // Nothing is written to pr_ch_type here; each value reaches the record only when
            // setValue runs with that property's display text. Drivers with an empty case, or with
            // no case, stay unchanged.
            switch (this.dranetraNr)
            {
                case 0:
                    {
                        break;
                    } // 0 - Kanal unbenutzt

                case 1:
                    {
                        this.Fehlertoleranz = 0;
                        this.SchnittstellenNr = 1;
                        this.Baudrate = 9600;
                        this.Datenformat = 8;
                        this.StopBit = 1;
                        this.Parität = 0;
                        this.Checksumme = false;
                        // For driver 1, ProtokollFormat 2 becomes a clear bit 1 of column 7 when
                        // setValue writes it.
                        this.ProtokollFormat = 2;
                        break;
                    } // Melsec AJ71C24
                
                case 2:
                    {
                        this.Fehlertoleranz = 0;
                        this.Baudrate = 9600;
                        this.SchnittstellenNr = 1;
                        // FXTyp 0 clears bit 1 of column 7 in setValue.
                        this.FXTyp = 0;
                        break;
                    } // MELSEC FX PG-Schnittstelle
                
                case 3:
                    {
                        break;
                    } // MELSEC Ax PG-Schnittstelle
                
                case 4:
                    {
                        this.Fehlertoleranz = 0;
                        this.SchnittstellenNr = 1;
                        this.Baudrate = 9600;
                        this.Datenformat = 8;
                        this.StopBit = 1;
                        this.Parität = 0;
                        this.Checksumme = false;
                        break;
                    } // MATSUSHITA MC, FP1-10
                
                case 5:
                    {
                        this.Fehlertoleranz = 0;
                        this.SchnittstellenNr = 1;
                        break;
                    } // SIMATIC S5 AS511 (PG)
                
                case 6:
                    {
                        this.Fehlertoleranz = 0;
                        this.SchnittstellenNr = 1;
                        this.Baudrate = 19200;
                        // MPIAdresse takes the lowest value the setter allows and LastMPIAdresse
                        // the highest, 0 and 31.
                        this.MPIAdresse = 0;
                        this.LastMPIAdresse = 31;
                        break;
                    } // Siemens S7 MPI-Adapter
                
                case 7:
                    {
                        this.Fehlertoleranz = 0;
                        // SPSTyp 0 is one of the two values its setter accepts.
                        this.SPSTyp = 0;
                        break;
                    } // IBH Soft SPS
                
                case 8:
                    {
                        this.Fehlertoleranz = 0;
                        // 2 is the lowest value the IRQAdresse setter allows.
                        this.IRQAdresse = 2;
                        // Conversion.Val reads the "&H" prefix as hexadecimal. The result fits in
                        // a short, so no unchecked wrapper is used.
                        this.PortAdresse = (short)Math.Round(Conversion.Val("&H2E0"));
                        // &HD000 is above 32767, the largest short. The cast runs unchecked so it
                        // does not throw, but the stored short cannot equal the positive number.
                        this.SpeicherAdresse = unchecked((short)Math.Round(Conversion.Val("&HD000")));
                        break;
                    } // S5 ARCOM (Arcnet)
                
                case 9:
                    {
                        this.Fehlertoleranz = 0;
                        break;
                    } // BERTHEL K5 (DPR)
                
                case 10:
                    {
                        this.Fehlertoleranz = 0;
                        this.SchnittstellenNr = 1;
                        this.Baudrate = 9600;
                        this.Datenformat = 8;
                        this.StopBit = 1;
                        this.Parität = 0;
                        this.Checksumme = false;
                        break;
                    } // HBT Gercom
                
                case 11:
                    {
                        this.Fehlertoleranz = 0;
                        this.SchnittstellenNr = 1;
                        this.Baudrate = 9600;
                        this.Datenformat = 8;
                        this.StopBit = 1;
                        this.Parität = 0;
                        // AdressierungsArt 0 is the lowest of its 0 to 2 range.
                        this.AdressierungsArt = 0;
                        break;
                    } // 3964 (R)
                
                case 12:
                    {
                        this.Fehlertoleranz = 0;
                        // Empty text passes the 60-character check.
                        this.ServerName = string.Empty;
                        // 100 lies inside the setter's 0 to 999 range.
                        this.AuffrischIntervall = 100;
                        break;
                    } // OPC-Client
                
                case 13:
                    {
                        this.Fehlertoleranz = 0;
                        this.SchnittstellenNr = 1;
                        this.Baudrate = 9600;
                        this.RemoteName = string.Empty;
                        // SaiaSBusÜbertragung 0 clears the shared transfer field. If setValue's
                        // SAIA branch then runs for driver 13, it also sets Baudrate to 9600.
                        this.SaiaSBusÜbertragung = 0;
                        break;
                    } // SAIA S-Bus

                case 14:
                    {
                        this.Fehlertoleranz = 0;
                        this.SchnittstellenNr = 1;
                        break;
                    } //'14 - Digitec PCM 100
                
                case 15:
                    {
                        this.Fehlertoleranz = 0;
                        break;
                    } // Beckhoff TWINCAT
                
                case 16:
                    {
                        this.Fehlertoleranz = 0;
                        // Empty text replaces any loaded path; setValue later stores it in the
                        // RemoteName entry.
                        this.PhoenixProjektPfad = string.Empty;
                        break;
                    } // Phoenix PC WORX
                
                case 17:
                    {
                        this.Fehlertoleranz = 0;
                        break;
                    } // Micro Design
                
                case 18:
                    {
                        this.Fehlertoleranz = 0;
                        this.SchnittstellenNr = 1;
                        this.Baudrate = 9600;
                        this.Datenformat = 8;
                        this.StopBit = 1;
                        this.Parität = 0;
                        this.Checksumme = false;
                        break;
                    } // Mesomatic DK 800
                
                case 19:
                    {
                        this.Fehlertoleranz = 0;
                        break;
                    } // ODBC
                
                case 20:
                    {
                        this.Fehlertoleranz = 0;
                        this.SchnittstellenNr = 1;
                        this.Baudrate = 9600;
                        this.Datenformat = 8;
                        this.StopBit = 1;
                        this.Parität = 0;
                        break;
                    } // COSMOS Plueth
                
                case 21:
                    {
                        this.Fehlertoleranz = 0;
                        // Only the memory address gets a default here, through the same unchecked
                        // &HD000 cast as for driver 8.
                        this.SpeicherAdresse = unchecked((short)Math.Round(Conversion.Val("&HD000")));
                        break;
                    } // Digitec PCM 200
                
                case 22:
                    {
                        this.Fehlertoleranz = 0;
                        break;
                    } // Softing Profiboard FMS
                
                case 23:
                    {
                        this.Fehlertoleranz = 0;
                        break;
                    } // FTP
                
                case 24:
                    {
                        this.Fehlertoleranz = 0;
                        this.SchnittstellenNr = 1;
                        break;
                    } // Kodak Ektapro P-COM
                
                case 25:
                    {
                        this.Fehlertoleranz = 0;
                        this.RemoteName = string.Empty;
                        this.Port = string.Empty;
                        // AdressierungsArt 0 later replaces the whole of column 7 in setValue.
                        this.AdressierungsArt = 0;
                        break;
                    } // S5/S7 Ethernet (Inat/Helmholz)
                
                case 26:
                    {
                        this.Fehlertoleranz = 0;
                        this.RemoteName = string.Empty;
                        this.Port = string.Empty;
                        // MTCPTyp bypasses FXTyp's 0-or-1 check. That is how the value 2, which
                        // the constructor reads for driver 26 when bit 1 is set, can be stored.
                        this.MTCPTyp = 2;
                        break;
                    } // Melsec TCP/IP
                
                case 27:
                    {
                        this.Fehlertoleranz = 0;
                        break;
                    } // SIMATIC WinAC
                
                case 28:
                    {
                        this.Fehlertoleranz = 0;
                        this.SchnittstellenNr = 1;
                        this.Baudrate = 9600;
                        this.Datenformat = 8;
                        this.StopBit = 1;
                        this.Parität = 0;
                        break;
                    } // HBM AED
                
                case 29:
                    {
                        this.Fehlertoleranz = 0;
                        this.SchnittstellenNr = 1;
                        this.Baudrate = 9600;
                        this.Datenformat = 8;
                        this.StopBit = 1;
                        this.Parität = 0;
                        break;
                    } // Pilz Px 30/120
                
                case 30:
                    {
                        this.Fehlertoleranz = 0;
                        this.RemoteName = string.Empty;
                        this.LokalRemotePort = string.Empty;
                        // 0 clears bit 0 of column 7 once setValue runs with the transmit protocol
                        // text.
                        this.ÜbertragungsProtokoll = 0;
                        break;
                    } // Siemens S7 Ethernet
                
                case 31:
                    {
                        this.Fehlertoleranz = 0;
                        this.SchnittstellenNr = 1;
                        this.Baudrate = 9600;
                        this.Datenformat = 8;
                        this.StopBit = 1;
                        this.Parität = 0;
                        this.Checksumme = false;
                        break;
                    } // West 61 XX
                
                case 32:
                    {
                        this.Fehlertoleranz = 0;
                        this.RemoteName = string.Empty;
                        this.Port = string.Empty;
                        break;
                    } // W&T E/A-Server (TCP/IP)
                
                case 33:
                    {
                        this.Fehlertoleranz = 0;
                        this.SchnittstellenNr = 1;
                        break;
                    } // Entrelec Schiele
                
                case 34:
                    {
                        this.Fehlertoleranz = 0;
                        break;
                    } // PC I/O-Karte
                
                case 35:
                    {
                        this.Fehlertoleranz = 0;
                        this.SchnittstellenNr = 1;
                        this.Baudrate = 9600;
                        this.Datenformat = 8;
                        this.StopBit = 1;
                        this.Parität = 0;
                        break;
                    } // S7-216 (HSSE)
                
                case 36:
                    {
                        this.Fehlertoleranz = 0;
                        break;
                    } // Woehrle Soft-SPS A135
                
                case 37:
                    {
                        this.Fehlertoleranz = 0;
                        this.SchnittstellenNr = 1;
                        this.MPIAdresse = 0;
                        this.RemoteName = string.Empty;
                        this.LastMPIAdresse = 31;
                        break;
                    } // SIMATIC S7 MPI-Bridge
                
                case 38:
                    {
                        this.Fehlertoleranz = 0;
                        this.Kanal1Rate = 500;
                        this.Kanal2Rate = 500;
                        // TimeOut 500 is inside 0 to 32767, and for driver 38 setValue puts it in
                        // column 6.
                        this.TimeOut = 500;
                        // Wiederanlauf 30 is later written as the whole of column 7.
                        this.Wiederanlauf = 30;
                        break;
                    } // ESD CANBUS NovoTron
                
                case 39:
                    {
                        this.Fehlertoleranz = 0;
                        this.SchnittstellenNr = 1;
                        this.Baudrate = 9600;
                        this.Datenformat = 8;
                        this.StopBit = 1;
                        this.Parität = 0;
                        this.AdressierungsArt = 0;
                        break;
                    } // 6SM1 (3964 R)
                
                case 40:
                    {
                        this.Fehlertoleranz = 0;
                        this.PortAdresse = (short)Math.Round(Conversion.Val("&H2E0"));
                        this.SpeicherAdresse = unchecked((short)Math.Round(Conversion.Val("&HD000")));
                        this.IRQAdresse = 2;
                        break;
                    } // S7 ARCOM (Arcnet)
                
                case 41:
                    {
                        this.Fehlertoleranz = 0;
                        this.RemoteName = string.Empty;
                        this.Port = string.Empty;
                        break;
                    } // Modbus over TCP/IP
                
                case 42:
                    {
                        this.Fehlertoleranz = 0;
                        this.RemoteName = string.Empty;
                        this.Port = string.Empty;
                        break;
                    } // OEM TCP/IP
                
                case 43:
                    {
                        this.Fehlertoleranz = 0;
                        this.SchnittstellenNr = 1;
                        this.Baudrate = 9600;
                        this.Datenformat = 8;
                        this.StopBit = 1;
                        this.Parität = 0;
                        this.Checksumme = false;
                        break;
                    } // Indramat
                
                case 44:
                    {
                        this.Fehlertoleranz = 0;
                        this.SchnittstellenNr = 1;
                        // Hitachi differs from the common 9600, 8, 1, none set: 19200 baud, 7 data
                        // bits and parity 1. setValue writes these as 1920 in column 5, a set bit
                        // 0 and a set bit 2 with bit 3 clear in column 6.
                        this.Baudrate = 19200;
                        this.Datenformat = 7;
                        this.StopBit = 1;
                        this.Parität = 1;
                        break;
                    } // Hitachi H-Series
                
                case 45:
                    {
                        this.Fehlertoleranz = 0;
                        this.MPIAdresse = 0;
                        this.SpeicherAdresse = unchecked((short)Math.Round(Conversion.Val("&HD000")));
                        this.IRQAdresse = 2;
                        this.LastMPIAdresse = 31;
                        break;
                    } // S7 MPI-Card (Woehrle)
                
                case 46:
                    {
                        this.Fehlertoleranz = 0;
                        this.SchnittstellenNr = 1;
                        // Baudrate has no check, so 120 is stored as given, and setValue writes 12
                        // to column 5.
                        this.Baudrate = 120;
                        this.Datenformat = 8;
                        this.StopBit = 1;
                        this.Parität = 0;
                        // Driver 46 is one of the four drivers whose SAIA branch in setValue
                        // resets Baudrate: 0 gives 9600, replacing the 120 above.
                        this.SaiaSBusÜbertragung = 0;
                        break;
                    } // Maguire MLAN
                
                case 47:
                    {
                        this.Fehlertoleranz = 0;
                        this.SchnittstellenNr = 1;
                        this.Baudrate = 9600;
                        this.Datenformat = 8;
                        this.StopBit = 1;
                        this.Parität = 0;
                        break;
                    } // Soehnle S20
                
                case 48:
                    {
                        this.Fehlertoleranz = 0;
                        this.SchnittstellenNr = 1;
                        this.Baudrate = 9600;
                        this.Datenformat = 8;
                        this.StopBit = 1;
                        this.Parität = 0;
                        break;
                    } // Reinhardt MWS5
                
                case 49:
                    {
                        this.Fehlertoleranz = 0;
                        this.SchnittstellenNr = 1;
                        this.Baudrate = 9600;
                        this.Datenformat = 8;
                        this.StopBit = 1;
                        this.Parität = 0;
                        break;
                    } // Messstation ALMO3
                
                case 50:
                    {
                        this.Fehlertoleranz = 0;
                        this.SchnittstellenNr = 1;
                        this.Baudrate = 9600;
                        this.Datenformat = 8;
                        this.StopBit = 1;
                        this.Parität = 0;
                        // For drivers other than 1, ProtokollFormat 1 sets bit 0 of column 7 in
                        // setValue.
                        this.ProtokollFormat = 1;
                        break;
                    } // MODBUS
                
                case 51:
                    {
                        this.Fehlertoleranz = 0;
                        // A fixed device name that setValue writes to the RemoteName entry.
                        this.DeviceName = "S7ONLINE";
                        this.S7Typ = 0;
                        break;
                    } // Siemens SIMATIC S7 PRODAVE  
                
                case 52:
                    {
                        this.Fehlertoleranz = 0;
                        break;
                    } // NovoTron RS 232
                
                case 53:
                    {
                        this.Fehlertoleranz = 0;
                        this.SchnittstellenNr = 1;
                        break;
                    } // ABS-SMG
                
                case 54:
                    {
                        this.Fehlertoleranz = 0;
                        break;
                    } // GHH
                
                case 55:
                    {
                        this.Fehlertoleranz = 0;
                        this.SchnittstellenNr = 1;
                        this.Baudrate = 9600;
                        break;
                    } // KEB
                
                case 56:
                    {
                        this.Fehlertoleranz = 0;
                        // VerbindungsNr 0 goes to column 1 in setValue.
                        this.VerbindungsNr = 0;
                        break;
                    } // S7 IBH-Net (IBH-Link)
                
                case 57:
                    {
                        this.Fehlertoleranz = 0;
                        this.RemoteName = string.Empty;
                        // Port is a string, so the number is given as text.
                        this.Port = "502";
                        break;
                    } // Wago Ethernet
                
                case 58:
                    {
                        this.Fehlertoleranz = 0;
                        this.SchnittstellenNr = 1;
                        break;
                    } // Colortronic CDS
                
                case 59:
                    {
                        this.Fehlertoleranz = 0;
                        this.RemoteName = string.Empty;
                        // ReadWritePort uses the RemotePort entry, the same one Port uses for
                        // other drivers.
                        this.ReadWritePort = string.Empty;
                        this.ÜbertragungsProtokoll = 0;
                        break;
                    } // ADAM 8000 Ethernet
                
                case 60:
                    {
                        break;
                    } // '60 - ADAM 6000 Ethernet
                
                case 61:
                    {
                        this.Fehlertoleranz = 0;
                        this.SchnittstellenNr = 1;
                        this.Baudrate = 9600;
                        this.Datenformat = 8;
                        this.StopBit = 1;
                        this.Parität = 0;
                        // Signal 0 and Handshake 0 clear bits 0 to 3 of column 7 when setValue
                        // writes them.
                        this.Signal = 0;
                        this.Handshake = 0;
                        break;
                    } // '61 - ASCII seriell
                
                case 62:
                    {
                        this.Fehlertoleranz = 0;
                        this.SchnittstellenNr = 1;
                        this.Baudrate = 9600;
                        this.Datenformat = 8;
                        this.StopBit = 1;
                        this.Parität = 0;
                        break;
                    } // 62:  ADAM 4000/5000
                
                case 63:
                    {
                        this.Fehlertoleranz = 0;
                        break;
                    } // 63 - MODBUS Plus
                
                case 64:
                    {
                        this.Fehlertoleranz = 0;
                        this.RemoteName = string.Empty;
                        this.ReadWritePort = string.Empty;
                        this.ÜbertragungsProtokoll = 0;
                        break;
                    } // Siemens S7 Ethernet Fetch/Write
                
                case 65:
                    {
                        this.Fehlertoleranz = 0;
                        this.RemoteName = string.Empty;
                        // "3/2" goes to the RemotePort entry as typed.
                        this.TSAP = "3/2";
                        break;
                    } // Siemens S7 Ethernet ISO on TCP (RFC 1006)
                
                case 66:
                    {
                        this.Fehlertoleranz = 0;
                        // Driver 66 reads its timeout from column 2, so TimeOut 100 later lands
                        // there. Baudrate 3840 becomes 384 in column 5.
                        this.StationsNr = 0;
                        this.TimeOut = 100;
                        this.SchnittstellenNr = 1;
                        this.Baudrate = 3840;
                        this.Datenformat = 8;
                        this.StopBit = 1;
                        this.Parität = 0;
                        break;
                    } // Duerr
                
                case 67:
                    {
                        this.Fehlertoleranz = 0;
                        break;
                    } // S7 Interbus Slave
                
                case 68:
                    {
                        this.Fehlertoleranz = 0;
                        this.SchnittstellenNr = 1;
                        this.Baudrate = 9600;
                        this.Datenformat = 8;
                        this.StopBit = 1;
                        // Parity 2 sets both bits 2 and 3 of column 6 in setValue.
                        this.Parität = 2;
                        break;
                    } // AEG A120/A250
                
                case 69:
                    {
                        this.Fehlertoleranz = 0;
                        this.SchnittstellenNr = 1;
                        this.Baudrate = 9600;
                        // 7 data bits set bit 0 of column 6, and parity 1 sets bit 2 with bit 3
                        // clear.
                        this.Datenformat = 7;
                        this.StopBit = 1;
                        this.Parität = 1;
                        break;
                    } // BRAN-LUEBBE - PP1
                
                case 70:
                    {
                        this.Fehlertoleranz = 0;
                        this.RemoteName = string.Empty;
                        this.Port = string.Empty;
                        break;
                    } // ASCII TCP/IP
                
                case 71:
                    {
                        this.Fehlertoleranz = 0;
                        this.SchnittstellenNr = 1;
                        this.Baudrate = 9600;
                        this.MPIAdresse = 0;
                        this.LastMPIAdresse = 31;
                        break;
                    } // Siemens Simatic S7 HMI-Adapter
                
                case 72:
                    {
                        this.Fehlertoleranz = 0;
                        this.SchnittstellenNr = 1;
                        this.Baudrate = 9600;
                        this.PPIAdresse = 0;
                        break;
                    } // Siemens Simatic S7-200 PPI-Adapter
                
                case 73:
                    {
                        this.Fehlertoleranz = 0;
                        this.SchnittstellenNr = 1;
                        this.Baudrate = 9600;
                        this.Datenformat = 8;
                        this.StopBit = 1;
                        this.Parität = 0;
                        break;
                    } // Nagel FK 80/100
                
                case 74:
                    {
                        this.Fehlertoleranz = 0;
                        this.SchnittstellenNr = 1;
                        break;
                    } // Allen Bradley DF1
                
                case 75:
                    {
                        this.Fehlertoleranz = 0;
                        this.SchnittstellenNr = 1;
                        this.Baudrate = 9600;
                        this.Datenformat = 8;
                        this.StopBit = 1;
                        this.Parität = 0;
                        break;
                    } // PSG-II
                
                case 76:
                    {
                        this.Fehlertoleranz = 0;
                        this.SchnittstellenNr = 1;
                        this.Baudrate = 9600;
                        this.RemoteName = string.Empty;
                        this.SaiaSBusÜbertragung = 0;
                        break;
                    } // LUXMATE BMS
                
                case 77:
                    {
                        this.Fehlertoleranz = 0;
                        this.RemoteName = string.Empty;
                        break;
                    } // LITENET
                
                case 78:
                    {
                        this.RemoteName = string.Empty;
                        this.Port = "5001";
                        this.Fehlertoleranz = 0;
                        break;
                    } // Rayonic Universal Ethernet Interface
                
                case 79:
                    {
                        this.Fehlertoleranz = 0;
                        break;
                    } // ASCII UDP
                
                case 80:
                    {
                        this.Fehlertoleranz = 0;
                        break;
                    } // VTP-IC
                
                case 81:
                    {
                        this.Fehlertoleranz = 0;
                        this.RemoteName = "224.0.23.12";
                        // These two fields are written directly, skipping the setters, so the
                        // empty local address and transfer value 0 apply without length or range
                        // checks.
                        this.m_LokalIPAdresse = string.Empty;

                        this.m_ÜbertragungsProtokoll = 0;
                        break;
                    } // KNX-IP
                
                case 82:
                    {
                        this.Fehlertoleranz = 0;
                        this.SchnittstellenNr = 1;
                        this.Baudrate = 19200;
                        this.Datenformat = 7;
                        // 2 stop bits set bit 1 of column 6 in setValue.
                        this.StopBit = 2;
                        this.Parität = 1;
                        break;
                    } // OMRON HOST LINK
                
                case 83:
                    {
                        this.Fehlertoleranz = 0;
                        break;
                    } // GeCo-IO-Interface
                
                case 84:
                    {
                        this.Fehlertoleranz = 0;
                        this.SchnittstellenNr = 1;
                        // 2400 baud becomes 240 in column 5.
                        this.Baudrate = 2400;
                        break;
                    } // MBUS
                
                case 85:
                    {
                        this.Fehlertoleranz = 0;
                        this.SchnittstellenNr = 1;
                        this.Baudrate = 9600;
                        this.Datenformat = 8;
                        this.StopBit = 1;
                        this.Parität = 0;
                        this.SchnittstellenNr = 1;
                        this.RemoteName = string.Empty;
                        this.Port = "10001";
                        // SaiaSBusÜbertragung 1 sets bit 0 of column 7 through setValue's SAIA
                        // branch. Driver 85 is not among the drivers whose Baudrate that branch
                        // changes.
                        this.SaiaSBusÜbertragung = 1;
                        break;
                    } // EATON easyCom

                case 86:
                    {
                        this.Fehlertoleranz = 0;
                        break;
                    } // digitalSTROM

                case 87:
                    {
                        this.Fehlertoleranz = 0;
                        this.RemoteName = string.Empty;
                        // "public" goes to the RemotePort entry, the same entry Port uses.
                        // Whichever of the two setValue writes last is kept.
                        this.Community = "public";
                        this.Port = "161";
                        break;
                    } // SNMP

                case 88:
                    {
                        // From driver 88 on, the defaults use error tolerance 1 instead of 0.
                        this.Fehlertoleranz = 1;
                        break;
                    } // BACnet

                case 89:
                    {
                        this.Fehlertoleranz = 1;
                        this.RemoteName = string.Empty;
                        // The second assignment leaves the placeholder text "Adress:Port" as the
                        // remote name.
                        this.RemoteName = "Adress:Port";
                        // ClientID "0" also becomes what SAPID and SpecialParameter return, since
                        // they share its field.
                        this.ClientID = "0";
                        this.UserName = string.Empty;
                        this.PasswordKlartext = string.Empty;
                        break;
                    } // MQTT Client

                case 90:
                    {
                        this.Fehlertoleranz = 1;
                        this.RemoteName = string.Empty;
                        // Empty text; the same field also backs SAPID and SpecialParameter.
                        this.ClientID = string.Empty;
                        break;
                    } // OPC UA Client

                case 91:
                    {
                        this.Fehlertoleranz = 1;
                        this.RemoteName = string.Empty;
                        this.UserName = string.Empty;
                        this.PasswordKlartext = string.Empty;
                        break;
                    } // Honeywell MB Secure ISOM

                case 92:
                    {
                        this.Fehlertoleranz = 1;
                        this.RemoteName = string.Empty;
                        this.UserName = string.Empty;
                        this.PasswordKlartext = string.Empty;
                        // SAPID shares m_ClientID, so this also empties ClientID and
                        // SpecialParameter.
                        this.SAPID = string.Empty;
                        break;
                    } // REST SAP RFC

                case 93:
                    {
                        this.Fehlertoleranz = 1;
                        this.RemoteName = string.Empty;
                        this.UserName = string.Empty;
                        this.PasswordKlartext = string.Empty;
                        // SpecialParameter shares m_ClientID as well, so ClientID and SAPID become
                        // empty too.
                        this.SpecialParameter = string.Empty;
                        break;
                    } // REST VIDEO

                case 94:
                    {
                        this.Fehlertoleranz = 1;
                        this.RemoteName = string.Empty;
                        // ApiConsumer shares m_Username, and Token is stored in the Password entry
                        // by setValue.
                        this.ApiConsumer = string.Empty;
                        this.Token = string.Empty;
                        break;
                    } // Zumtobel LITECOM

                case 95:
                    {
                        this.Fehlertoleranz = 1;
                        this.RemoteName = string.Empty;
                        break;
                    } // MAX! Cube

                case 96:
                    {
                        this.Fehlertoleranz = 1;
                        this.RemoteName = string.Empty;
                        this.SchnittstellenNr = 1;
                        this.Port = "1966";
                        // Driver 96 is in the SAIA branch's list, so setValue with value 1 sets
                        // this object's Baudrate to 0.
                        this.SaiaSBusÜbertragung = 1;
                        break;
                    } // DESCON TROL

                case 97:
                    {
                        this.Fehlertoleranz = 1;
                        this.RemoteName = string.Empty;
                        break;
                    } // Luma Sense EZHub

                case 98:
                    {
                        break;
                    } // CALROZO TCP/IP

                case 99:
                    {
                        break;
                    } // DDE-Direkt

                // Numbers 100, 101 and 111 have no name in DRANETRANumberToName and no defaults.
                case 100:
                    {
                        break;
                    }

                case 101:
                    {
                        break;
                    }

                case 102:
                    {
                        this.Fehlertoleranz = 1;
                        // setValue writes ReportName to the RemoteName entry.
                        this.ReportName = string.Empty;
                        break;
                    } // RDLC

                case 103:
                    {
                        this.Fehlertoleranz = 1;
                        this.RemoteName = string.Empty;
                        // Port "1000" is stored as text in the RemotePort entry.
                        this.Port = "1000";
                        break;
                    } // "CALLARO TCP

                case 104:
                    {
                        this.Fehlertoleranz = 1;
                        this.RemoteName = string.Empty;
                        this.UserName = string.Empty;
                        this.PasswordKlartext = string.Empty;
                        this.SAPID = string.Empty;
                        break;
                    } // SAP Connector

                case 105:
                    {
                        this.Fehlertoleranz = 1;
                        this.RemoteName = string.Empty;
                        break;
                    } // Allen Bradley Ethernet DF1

                case 106:
                    {
                        this.Fehlertoleranz = 1;
                        this.RemoteName = string.Empty;
                        this.Port = string.Empty;
                        break;
                    } // Allen Bradley Logix 5000 EtherNet/IP

                case 107:
                    {
                        this.Fehlertoleranz = 1;
                        this.RemoteName = string.Empty;
                        this.Port = string.Empty;
                        break;
                    } // Kostal PIKO Wechselrichter

                case 108:
                    {
                        this.Fehlertoleranz = 1;
                        this.Port = string.Empty;
                        this.UserName = string.Empty;
                        this.PasswordKlartext = string.Empty;
                        break;
                    } // Vanderbilt SPC Flex C

                case 109:
                    {
                        this.Fehlertoleranz = 1;
                        this.RemoteName = string.Empty;
                        this.SchnittstellenNr = 1;
                        // Driver 109 is not in the SAIA branch's list, so its Baudrate is not
                        // changed there.
                        this.SaiaSBusÜbertragung = 1;
                        break;
                    } // Bicker UPSI

                case 110:
                    {
                        this.Fehlertoleranz = 1;
                        this.RemoteName = string.Empty;
                        this.Port = "29012";
                        this.UserName = string.Empty;
                        this.PasswordKlartext = string.Empty;
                        break;
                    } // CALLARO X64
                
                case 111:
                    {
                        break;
                    }

                case 112:
                    {
                        this.Fehlertoleranz = 1;
                        this.RemoteName = string.Empty;
                        // Baudrate 9600 later stores 960 in column 5.
                        this.Baudrate = 9600;
                        this.RemoteName = string.Empty;
                        this.SaiaSBusÜbertragung = 1;
                        break;
                    } // ABI MC 1500

                case 113:
                    {
                        this.Fehlertoleranz = 1;
                        this.RemoteName = string.Empty;
                        this.UserName = string.Empty;
                        this.PasswordKlartext = string.Empty;
                        break;
                    } // Siveillance Intrusion ADV/PRO

                case 114:
                    {
                        this.Fehlertoleranz = 1;
                        this.RemoteName = string.Empty;
                        this.UserName = string.Empty;
                        this.PasswordKlartext = string.Empty;
                        break;
                    } // EBMPAPST EC-Control
            } //Select Case...
        }//end setToDefaults...

        /// <summary>
        /// Writes one property of this object back into row channelNr of ch_type. It finds the
        /// property by comparing propertyName case-sensitively with the localised text of each
        /// display name key in turn; the first match wins, and an unmatched name writes nothing.
        /// Bit-field properties change only their bits through SetBit16 and ClearBit16, while
        /// several others replace all of column 7. Numbers pass checked casts to short, so a value
        /// above 32767 throws OverflowException. Example: Baudrate 19200 under the Speed text
        /// stores 1920 in column 5.
        /// </summary>
        public void setValue(int channelNr, string propertyName, ref Channel.pr_ch_type ch_type)
        {
            if (Operators.CompareString(propertyName, GlobalFile.Language.GetString("*frmChannels_Channel_Alias_Name"), false) == 0)
            {
                // The alias is stored as it is, with no trimming or length check.
                ch_type.Channel_Alias_Name[channelNr] = Channel_Alias_Name;
            }
            else if (Operators.CompareString(propertyName, GlobalFile.Language.GetString("*frmChannels_Fehlertoleranz"), false) == 0)
            {
                ch_type.Kanal[channelNr, 4] = checked((short)Fehlertoleranz);
            }
            else if (Operators.CompareString(propertyName, GlobalFile.Language.GetString("*frmChannels_Schnittstelle"), false) == 0)
            {
                ch_type.Kanal[channelNr, 1] = checked((short)SchnittstellenNr);
            }
            else if (Operators.CompareString(propertyName, GlobalFile.Language.GetString("*frmChannels_Speed"), false) == 0)
            {
                // Divides by 10 and rounds, so 9600 becomes 960 and 115200 becomes 11520. The
                // constructor multiplies by 10 when reading.
                ch_type.Kanal[channelNr, 5] = checked((short)Math.Round((double)Baudrate / 10.0));
            }
            else if (Operators.CompareString(propertyName, GlobalFile.Language.GetString("*frmChannels_Datenformat"), false) == 0)
            {
                if (Datenformat == 8)
                {
                    // Datenformat 8 clears bit 0 and 7 sets it. The constructor reads 8 minus that
                    // bit.
                    ch_type.Kanal[channelNr, 6] = GlobalFile.ClearBit16(ref ch_type.Kanal[channelNr, 6], 0);
                }
                else if (Datenformat == 7)
                {
                    ch_type.Kanal[channelNr, 6] = GlobalFile.SetBit16(ref ch_type.Kanal[channelNr, 6], 0);
                }
            }
            else if (Operators.CompareString(propertyName, GlobalFile.Language.GetString("*frmChannels_StopBit"), false) == 0)
            {
                if (StopBit == 1)
                {
                    // Stop bit 1 clears bit 1 and stop bit 2 sets it, matching the constructor's
                    // (bit / 2) + 1.
                    ch_type.Kanal[channelNr, 6] = GlobalFile.ClearBit16(ref ch_type.Kanal[channelNr, 6], 1);
                }
                else if (StopBit == 2)
                {
                    ch_type.Kanal[channelNr, 6] = GlobalFile.SetBit16(ref ch_type.Kanal[channelNr, 6], 1);
                }
            }
            else if (Operators.CompareString(propertyName, GlobalFile.Language.GetString("*frmChannels_Parity"), false) == 0)
            {
                if (Parität == 0)
                {
                    // Parity 0 also sets bit 3. The constructor ignores bit 3 while bit 2 is
                    // clear, so the value still reads back as 0.
                    ch_type.Kanal[channelNr, 6] = GlobalFile.ClearBit16(ref ch_type.Kanal[channelNr, 6], 2);
                    ch_type.Kanal[channelNr, 6] = GlobalFile.SetBit16(ref ch_type.Kanal[channelNr, 6], 3);
                }
                else if (Parität == 1)
                {
                    ch_type.Kanal[channelNr, 6] = GlobalFile.SetBit16(ref ch_type.Kanal[channelNr, 6], 2);
                    ch_type.Kanal[channelNr, 6] = GlobalFile.ClearBit16(ref ch_type.Kanal[channelNr, 6], 3);
                }
                else if (Parität == 2)
                {
                    ch_type.Kanal[channelNr, 6] = GlobalFile.SetBit16(ref ch_type.Kanal[channelNr, 6], 2);
                    ch_type.Kanal[channelNr, 6] = GlobalFile.SetBit16(ref ch_type.Kanal[channelNr, 6], 3);
                }
            }
            else if (Operators.CompareString(propertyName, GlobalFile.Language.GetString("*frmChannels_Checksum"), false) == 0)
            {
                if (Checksumme)
                {
                    // Touches bit 0 only, the bit ProtokollFormat and ÜbertragungsProtokoll also
                    // use for other drivers.
                    ch_type.Kanal[channelNr, 7] = GlobalFile.SetBit16(ref ch_type.Kanal[channelNr, 7], 0);
                }
                else if (!Checksumme)
                {
                    ch_type.Kanal[channelNr, 7] = GlobalFile.ClearBit16(ref ch_type.Kanal[channelNr, 7], 0);
                }
            }
            else if (Operators.CompareString(propertyName, GlobalFile.Language.GetString("*frmChannels_ProtokollFormat"), false) == 0)
            {
                if (this.dranetraNr != 1)
                {
                    // Drivers other than 1: 0 clears bit 0 and any other value sets it.
                    if (ProtokollFormat == 0)
                    {
                        ch_type.Kanal[channelNr, 7] = GlobalFile.ClearBit16(ref ch_type.Kanal[channelNr, 7], 0);
                    }
                    else
                    {
                        ch_type.Kanal[channelNr, 7] = GlobalFile.SetBit16(ref ch_type.Kanal[channelNr, 7], 0);
                    }
                }
                else
                {
                    // Driver 1: 1 sets bit 1 and 2 clears it; other values leave column 7 alone.
                    if (ProtokollFormat == 1)
                    {
                        ch_type.Kanal[channelNr, 7] = GlobalFile.SetBit16(ref ch_type.Kanal[channelNr, 7], 1);
                    }
                    else if (ProtokollFormat == 2)
                    {
                        ch_type.Kanal[channelNr, 7] = GlobalFile.ClearBit16(ref ch_type.Kanal[channelNr, 7], 1);
                    }
                }
            }
            else if (Operators.CompareString(propertyName, GlobalFile.Language.GetString("*frmChannels_MPIAdr"), false) == 0)
            {
                // Overwrites the whole of column 7, including any flag bits set through other
                // properties.
                ch_type.Kanal[channelNr, 7] = checked((short)MPIAdresse);
            }
            else if (Operators.CompareString(propertyName, GlobalFile.Language.GetString("*frmChannels_LastMPIAdr"), false) == 0)
            {
                if (dranetraNr == 45)
                {
                    // Column 6 for driver 45, as in the constructor; column 3 for every other
                    // driver.
                    ch_type.Kanal[channelNr, 6] = checked((short)LastMPIAdresse);
                }
                else
                {
                    ch_type.Kanal[channelNr, 3] = checked((short)LastMPIAdresse);
                }
            }
            else if (Operators.CompareString(propertyName, GlobalFile.Language.GetString("*frmChannels_PPIAdr"), false) == 0)
            {
                ch_type.Kanal[channelNr, 7] = checked((short)PPIAdresse);
            }
            else if (Operators.CompareString(propertyName, GlobalFile.Language.GetString("*frmChannels_timeout"), false) == 0)
            {
                if (dranetraNr == 38)
                {
                    // The constructor reads TimeOut only for drivers 38 and 66, but here every
                    // driver other than 38 writes column 2.
                    ch_type.Kanal[channelNr, 6] = checked((short)TimeOut);
                }
                else
                {
                    ch_type.Kanal[channelNr, 2] = checked((short)TimeOut);
                }
            }
            else if (Operators.CompareString(propertyName, GlobalFile.Language.GetString("*frmChannels_RemoteName"), false) == 0)
            {
                // RemoteName, ReportName, ServerName, DeviceName, PhoenixProjektPfad and DDEServer
                // all land in this one RemoteName entry.
                ch_type.RemoteName[channelNr] = RemoteName;
            }
            else if (Operators.CompareString(propertyName, GlobalFile.Language.GetString("*frmChannels_ReportName"), false) == 0)
            {
                ch_type.RemoteName[channelNr] = ReportName;
            }
            else if (Operators.CompareString(propertyName, GlobalFile.Language.GetString("*frmChannels_LoginData"), false) == 0)
            {
                // LoginData returns null unless it was set, and that null is stored as it is.
                ch_type.RemotePort[channelNr] = LoginData;
            }
            else if (Operators.CompareString(propertyName, GlobalFile.Language.GetString("*frmChannels_LokalIPAdresse"), false) == 0)
            {
                // Writes the local IP text to the RemotePort entry, possibly empty after the
                // "3671" rule.
                ch_type.RemotePort[channelNr] = LokalIPAdresse;
            }
            else if (Operators.CompareString(propertyName, GlobalFile.Language.GetString("*frmChannels_ServerName"), false) == 0)
            {
                ch_type.RemoteName[channelNr] = ServerName;
            }
            else if (Operators.CompareString(propertyName, GlobalFile.Language.GetString("*frmChannels_TSAP"), false) == 0)
            {
                ch_type.RemotePort[channelNr] = TSAP;
            }
            else if (Operators.CompareString(propertyName, GlobalFile.Language.GetString("*frmChannels_ReadWritePort"), false) == 0)
            {
                ch_type.RemotePort[channelNr] = ReadWritePort;
            }
            else if (Operators.CompareString(propertyName, GlobalFile.Language.GetString("*frmChannels_transmitProt"), false) == 0 || Operators.CompareString(propertyName, GlobalFile.Language.GetString("*frmChannels_KNXAdressierung"), false) == 0)
            {
                // The transmit protocol and KNX addressing names both land here, since they share
                // m_ÜbertragungsProtokoll. 0 clears bit 0 of column 7 and 1 sets it.
                if (ÜbertragungsProtokoll == 0)
                {
                    ch_type.Kanal[channelNr, 7] = GlobalFile.ClearBit16(ref ch_type.Kanal[channelNr, 7], 0);
                }
                else
                {
                    ch_type.Kanal[channelNr, 7] = GlobalFile.SetBit16(ref ch_type.Kanal[channelNr, 7], 0);
                }
            }
            else if (Operators.CompareString(propertyName, GlobalFile.Language.GetString("*frmChannels_transmitProtSAIA"), false) == 0)
            {
                if (ÜbertragungsProtokoll == 0)
                {
                    ch_type.Kanal[channelNr, 7] = GlobalFile.ClearBit16(ref ch_type.Kanal[channelNr, 7], 0);
                }
                else
                {
                    ch_type.Kanal[channelNr, 7] = GlobalFile.SetBit16(ref ch_type.Kanal[channelNr, 7], 0);
                }
                // For drivers 13, 76, 46 and 96 the SAIA choice also sets this object's Baudrate:
                // 1 gives 0 and 0 gives 9600. Column 5 is not written here; that happens only when
                // setValue is called again with the Speed text.
                int Nr = this.dranetraNr;
                if (Nr == 13 || Nr == 76 || Nr == 46 || Nr == 96)
                {
                    if (ÜbertragungsProtokoll == 1)
                    {
                        Baudrate = 0;
                    }
                    else
                    {
                        Baudrate = 9600;
                    }
                }
            }
            else if (Operators.CompareString(propertyName, GlobalFile.Language.GetString("*frmChannels_verbNr"), false) == 0)
            {
                // Column 1 is shared with SchnittstellenNr and PortAdresse, so the last of the
                // three written is kept.
                ch_type.Kanal[channelNr, 1] = checked((short)VerbindungsNr);
            }
            else if (Operators.CompareString(propertyName, GlobalFile.Language.GetString("*frmChannels_DeviceName"), false) == 0)
            {
                ch_type.RemoteName[channelNr] = DeviceName;
            }
            else if (Operators.CompareString(propertyName, GlobalFile.Language.GetString("*frmChannels_S7-Typ"), false) == 0)
            {
                ch_type.Kanal[channelNr, 7] = checked((short)S7Typ);
            }
            else if (Operators.CompareString(propertyName, GlobalFile.Language.GetString("*frmChannels_MPIAdrCard"), false) == 0)
            {
                ch_type.Kanal[channelNr, 7] = checked((short)MPIAdresseCard);
            }
            else if (Operators.CompareString(propertyName, GlobalFile.Language.GetString("*frmChannels_SpeicherAdr"), false) == 0)
            {
                // Copied as it is into column 2, the column TimeOut also uses.
                ch_type.Kanal[channelNr, 2] = SpeicherAdresse;
            }
            else if (Operators.CompareString(propertyName, GlobalFile.Language.GetString("*frmChannels_IRQAdr"), false) == 0)
            {
                ch_type.Kanal[channelNr, 3] = checked((short)IRQAdresse);
            }
            else if (Operators.CompareString(propertyName, GlobalFile.Language.GetString("*frmChannels_Port"), false) == 0)
            {
                ch_type.RemotePort[channelNr] = Port;
            }
            else if (Operators.CompareString(propertyName, GlobalFile.Language.GetString("*frmChannels_PortAdr"), false) == 0)
            {
                // PortAdresse lands in column 1, the same column as SchnittstellenNr and
                // VerbindungsNr.
                ch_type.Kanal[channelNr, 1] = PortAdresse;
            }
            else if (Operators.CompareString(propertyName, GlobalFile.Language.GetString("*frmChannels_LokRemotePort"), false) == 0)
            {
                ch_type.RemotePort[channelNr] = LokalRemotePort;
            }
            else if (Operators.CompareString(propertyName, GlobalFile.Language.GetString("*frmChannels_AdrArt"), false) == 0)
            {
                // Overwrites the whole of column 7 with the value 0 to 2.
                ch_type.Kanal[channelNr, 7] = checked((short)AdressierungsArt);
            }
            else if (Operators.CompareString(propertyName, GlobalFile.Language.GetString("*frmChannels_PhProjektPfad"), false) == 0)
            {
                ch_type.RemoteName[channelNr] = PhoenixProjektPfad;
            }
            else if (Operators.CompareString(propertyName, GlobalFile.Language.GetString("*frmChannels_AuffrischIntervall"), false) == 0)
            {
                // Stored raw in column 5, unlike Baudrate, which is divided by 10.
                ch_type.Kanal[channelNr, 5] = checked((short)AuffrischIntervall);
            }
            else if (Operators.CompareString(propertyName, GlobalFile.Language.GetString("*frmChannels_FXTyp"), false) == 0)
            {
                if (FXTyp == 0)
                {
                    // FXTyp 1 sets bit 1 and 0 clears it. The value 2 that driver 26 can hold
                    // writes nothing in this branch.
                    ch_type.Kanal[channelNr, 7] = GlobalFile.ClearBit16(ref ch_type.Kanal[channelNr, 7], 1);
                }
                else if (FXTyp == 1)
                {
                    ch_type.Kanal[channelNr, 7] = GlobalFile.SetBit16(ref ch_type.Kanal[channelNr, 7], 1);
                }
            }
            else if (Operators.CompareString(propertyName, GlobalFile.Language.GetString("*frmChannels_MTCPTyp"), false) == 0)
            {
                if (FXTyp == 0)
                {
                    // MTCPTyp reads the same field: 2 sets bit 1 and 0 clears it, while 1 writes
                    // nothing.
                    ch_type.Kanal[channelNr, 7] = GlobalFile.ClearBit16(ref ch_type.Kanal[channelNr, 7], 1);
                }
                else if (FXTyp == 2)
                {
                    ch_type.Kanal[channelNr, 7] = GlobalFile.SetBit16(ref ch_type.Kanal[channelNr, 7], 1);
                }
            }
            else if (Operators.CompareString(propertyName, GlobalFile.Language.GetString("*frmChannels_StatNr"), false) == 0)
            {
                ch_type.Kanal[channelNr, 3] = checked((short)StationsNr);
            }
            else if (Operators.CompareString(propertyName, GlobalFile.Language.GetString("*frmChannels_Kanal1Rate"), false) == 0)
            {
                // Kanal1Rate writes column 5, the column Baudrate stores divided by 10.
                ch_type.Kanal[channelNr, 5] = checked((short)Kanal1Rate);
            }
            else if (Operators.CompareString(propertyName, GlobalFile.Language.GetString("*frmChannels_Kanal2Rate"), false) == 0)
            {
                ch_type.Kanal[channelNr, 8] = checked((short)Kanal2Rate);
            }
            else if (Operators.CompareString(propertyName, GlobalFile.Language.GetString("*frmChannels_Wiederanlauf"), false) == 0)
            {
                // Overwrites the whole of column 7, like the other whole-value properties.
                ch_type.Kanal[channelNr, 7] = checked((short)Wiederanlauf);
            }
            else if (Operators.CompareString(propertyName, GlobalFile.Language.GetString("*frmChannels_DDETopic"), false) == 0)
            {
                // DDETopic is Port under another name, so Port is written.
                ch_type.RemotePort[channelNr] = Port;
            }
            else if (Operators.CompareString(propertyName, GlobalFile.Language.GetString("*frmChannels_DDEServer"), false) == 0)
            {
                // DDEServer is RemoteName under another name.
                ch_type.RemoteName[channelNr] = RemoteName;
            }
            else if (Operators.CompareString(propertyName, GlobalFile.Language.GetString("*frmChannels_SPSTyp"), false) == 0)
            {
                ch_type.Kanal[channelNr, 7] = checked((short)SPSTyp);
            }
            else if (Operators.CompareString(propertyName, GlobalFile.Language.GetString("*frmChannels_ClientID"), false) == 0 || Operators.CompareString(propertyName, GlobalFile.Language.GetString("*frmChannels_OPCINIFile"), false) == 0)
            {
                // The OPC extended-settings text also lands here and stores ClientID, since
                // OPC_ExtendedSettings itself only returns "...".
                ch_type.RemotePort[channelNr] = ClientID;
            }
            else if (Operators.CompareString(propertyName, GlobalFile.Language.GetString("*frmChannels_SAP_ID"), false) == 0)
            {
                // SAPID and SpecialParameter return the same m_ClientID, so this branch and the
                // next store the same text as the ClientID branch.
                ch_type.RemotePort[channelNr] = SAPID;
            }
            else if (Operators.CompareString(propertyName, GlobalFile.Language.GetString("*frmChannels_SP"), false) == 0)
            {
                ch_type.RemotePort[channelNr] = SpecialParameter;
            }
            else if (Operators.CompareString(propertyName, GlobalFile.Language.GetString("*frmChannels_Username"), false) == 0)
            {
                // UserName and ApiConsumer share m_Username, so both branches store the same text.
                ch_type.Username[channelNr] = UserName;
            }
            else if (Operators.CompareString(propertyName, GlobalFile.Language.GetString("*frmChannels_ApiConsumer"), false) == 0)
            {
                ch_type.Username[channelNr] = ApiConsumer;
            }
            else if (Operators.CompareString(propertyName, GlobalFile.Language.GetString("*frmChannels_Password"), false) == 0)
            {
                // The masked Password property is matched by name, but the plain text from
                // PasswordKlartext is what gets stored.
                ch_type.Password[channelNr] = PasswordKlartext;
            }
            else if (Operators.CompareString(propertyName, GlobalFile.Language.GetString("*frmChannels_Token"), false) == 0)
            {
                // Token shares the Password entry but keeps its own field apart from m_Password,
                // so the branch called last decides the stored text.
                ch_type.Password[channelNr] = Token;
            }
            else if (Operators.CompareString(propertyName, GlobalFile.Language.GetString("*frmChannels_Community"), false) == 0)
            {
                // Trims both ends, unlike the other string branches, which store the text as held.
                ch_type.RemotePort[channelNr] = m_Community.Trim();
            }
            else if (Operators.CompareString(propertyName, GlobalFile.Language.GetString("*frmChannels_Signal"), false) == 0)
            {
                // Signal equals bit 0 plus twice bit 1, so 3 sets both bits and 2 sets only bit 1.
                // Values outside 0 to 3 change nothing.
                switch (Signal)
                {
                    case 0:
                        ch_type.Kanal[channelNr, 7] = GlobalFile.ClearBit16(ref ch_type.Kanal[channelNr, 7], 0);
                        ch_type.Kanal[channelNr, 7] = GlobalFile.ClearBit16(ref ch_type.Kanal[channelNr, 7], 1);
                        break;
                    case 1:
                        ch_type.Kanal[channelNr, 7] = GlobalFile.SetBit16(ref ch_type.Kanal[channelNr, 7], 0);
                        ch_type.Kanal[channelNr, 7] = GlobalFile.ClearBit16(ref ch_type.Kanal[channelNr, 7], 1);
                        break;
                    case 2:
                        ch_type.Kanal[channelNr, 7] = GlobalFile.ClearBit16(ref ch_type.Kanal[channelNr, 7], 0);
                        ch_type.Kanal[channelNr, 7] = GlobalFile.SetBit16(ref ch_type.Kanal[channelNr, 7], 1);
                        break;
                    case 3:
                        ch_type.Kanal[channelNr, 7] = GlobalFile.SetBit16(ref ch_type.Kanal[channelNr, 7], 0);
                        ch_type.Kanal[channelNr, 7] = GlobalFile.SetBit16(ref ch_type.Kanal[channelNr, 7], 1);
                        break;
                }
            }
            else if (Operators.CompareString(propertyName, GlobalFile.Language.GetString("*frmChannels_Handshake"), false) == 0)
            {
                // Handshake uses bits 2 and 3 the same way: 1 sets bit 2, 2 sets bit 3, and 3 sets
                // both.
                switch (Handshake)
                {
                    case 0:
                        ch_type.Kanal[channelNr, 7] = GlobalFile.ClearBit16(ref ch_type.Kanal[channelNr, 7], 2);
                        ch_type.Kanal[channelNr, 7] = GlobalFile.ClearBit16(ref ch_type.Kanal[channelNr, 7], 3);
                        break;
                    case 1:
                        ch_type.Kanal[channelNr, 7] = GlobalFile.SetBit16(ref ch_type.Kanal[channelNr, 7], 2);
                        ch_type.Kanal[channelNr, 7] = GlobalFile.ClearBit16(ref ch_type.Kanal[channelNr, 7], 3);
                        break;
                    case 2:
                        ch_type.Kanal[channelNr, 7] = GlobalFile.ClearBit16(ref ch_type.Kanal[channelNr, 7], 2);
                        ch_type.Kanal[channelNr, 7] = GlobalFile.SetBit16(ref ch_type.Kanal[channelNr, 7], 3);
                        break;
                    case 3:
                        ch_type.Kanal[channelNr, 7] = GlobalFile.SetBit16(ref ch_type.Kanal[channelNr, 7], 2);
                        ch_type.Kanal[channelNr, 7] = GlobalFile.SetBit16(ref ch_type.Kanal[channelNr, 7], 3);
                        break;
                }
            }
        }

        /// <summary>
        /// A copy of the record passed to the first constructor that shares its arrays. The string
        /// constructor leaves it with null arrays.
        /// </summary>
        private Channel.pr_ch_type pch;
        private int m_dranetraNr;
        private int m_lfdNr;
        private int m_fehlertoleranz;
        private int m_SchnittstellenNr;
        private int m_baudrate;
        private int m_datenformat;
        private int m_stopBit;
        private int m_Parität;
        private int m_ProtokollFormat;
        private int m_Signal;
        /// <summary>
        /// Typed as object; the Handshake getter converts it with Conversions.ToInteger.
        /// </summary>
        private object m_Handshake;
        /// <summary>
        /// Backs both FXTyp (0 or 1 through its setter) and MTCPTyp (any value, 2 for driver 26).
        /// </summary>
        private int m_FXTyp;
        private int m_MPIAdresse;
        private int m_LastMPIAdresse;
        private int m_SPSType;
        private short m_PortAdresse;
        private short m_SpeicherAdresse;
        private int m_IRQAdresse;
        private int m_AdressierungsArt;
        private int m_AuffrischIntervall;
        /// <summary>
        /// Backs ÜbertragungsProtokoll, SaiaSBusÜbertragung and KNXAdressierung.
        /// </summary>
        private int m_ÜbertragungsProtokoll;
        private int m_Kanal1Rate;
        private int m_Kanal2Rate;
        /// <summary>
        /// Loaded only for drivers 38 and 66; otherwise 0 until set.
        /// </summary>
        private int m_TimeOut;
        private int m_WiederAnlauf;
        private int m_MPIAdresseCard;
        private int m_S7Typ;
        private int m_VerbindungsNr;
        private int m_StationsNr;
        private int m_PPIAdr;
        private bool m_CheckSumme;
        private string m_ServerName;
        private string m_PhoenixProjektPfad;
        /// <summary>
        /// Backs RemoteName and DDEServer.
        /// </summary>
        private string m_RemoteName;
        private string m_ReportName;
        /// <summary>
        /// Backs Port and DDETopic.
        /// </summary>
        private string m_Port;
        /// <summary>
        /// Backs ClientID, SAPID and SpecialParameter.
        /// </summary>
        private string m_ClientID;
        /// <summary>
        /// Backs UserName and ApiConsumer.
        /// </summary>
        private string m_Username;
        /// <summary>
        /// The plain password text; only PasswordKlartext exposes it.
        /// </summary>
        private string m_Password;
        private string m_Token;
        private string m_LokalRemotePort;
        private string m_LokalIPAdresse;
        /// <summary>
        /// The constructor does not load this field, so it starts as null.
        /// </summary>
        private string m_LoginData;
        private string m_DeviceName;
        private string m_ReadWritePort;
        private string m_TSAP;
        private string m_Community;
        private string m_iniFile;
        private bool m_HideExtendedSettings;

        private int[] c_baudraten = new int[]
		{
				300,
				600,
				1200,
				2400,
				4800,
				9600,
				14400,
				19200,
				38400,
				57600,
				115200
		};

        /// <summary>
        /// The upper bound for Kanal1Rate and Kanal2Rate; there is no lower bound.
        /// </summary>
        private int c_kanalratencount = 13;

        /// <summary>
        /// The longest text that the checked string setters accept; longer input is ignored.
        /// </summary>
        private int c_maxStringLength = 60;

        /// <summary>
        /// Equals short.MaxValue, so values that pass the TimeOut, Wiederanlauf and VerbindungsNr
        /// setters never overflow the checked short casts in setValue.
        /// </summary>
        private int c_maxIntValue = 32767;

        /// <summary>
        /// Starts as empty text, unlike the other string fields, which stay null after the string
        /// constructor.
        /// </summary>
        private string m_Channel_Alias_Name = "";
        /// <summary>
        /// Packed channel table: row i of Kanal holds 20 short columns for channel i, and each
        /// string array holds one entry per channel. As a struct, a copy shares the arrays but not
        /// later reassignments of them.
        /// </summary>
        public struct pr_ch_type
        {
            /// <summary>
            /// Columns used by Channel: 0 dranetraNr; 1 SchnittstellenNr, VerbindungsNr or
            /// PortAdresse; 2 SpeicherAdresse or TimeOut; 3 IRQAdresse, LastMPIAdresse or
            /// StationsNr; 4 Fehlertoleranz; 5 Baudrate / 10, AuffrischIntervall or Kanal1Rate; 6
            /// data, stop and parity bits (LastMPIAdresse for 45, TimeOut for 38); 7 flag bits or
            /// whole values; 8 Kanal2Rate.
            /// </summary>
            public short[,] Kanal;
            public string[] RemoteName;
            public string[] RemotePort;
            public string[] RemoteZusatz;
            public string[] Channel_Alias_Name;
            public string[] Username;
            public string[] Password;

            /// <summary>
            /// Allocates constMaxChannels + 1 rows and entries. Kanal starts all zero, which is
            /// driver number 0 in every row, a number for which setToDefaults does nothing. Call it
            /// on the variable itself; called on a copy, the new arrays go to the copy only.
            /// </summary>
            public void Initialize()
            {
                this.Kanal = new short[checked(GlobalFile.constMaxChannels + 1), 20];
                this.RemoteName = new string[checked(GlobalFile.constMaxChannels + 1)];
                this.RemotePort = new string[checked(GlobalFile.constMaxChannels + 1)];
                this.RemoteZusatz = new string[checked(GlobalFile.constMaxChannels + 1)];
                this.Username = new string[checked(GlobalFile.constMaxChannels + 1)];
                this.Password = new string[checked(GlobalFile.constMaxChannels + 1)];
                this.Channel_Alias_Name = new string[checked(GlobalFile.constMaxChannels + 1)];
                // The loop stops at constMaxChannels - 1, so the string entries at index
                // constMaxChannels stay null.
                int num = checked(GlobalFile.constMaxChannels - 1);
                for (int i = 0; i <= num; i = checked(i + 1))
                {
                    this.RemoteZusatz[i] = string.Empty;
                    this.RemoteName[i] = string.Empty;
                    this.RemotePort[i] = string.Empty;
                    this.Username[i] = string.Empty;
                    this.Password[i] = string.Empty;
                    this.Channel_Alias_Name[i] = string.Empty;
                }
            }
        }
    }
}
