/*
 * Decodes an SIO communication reply from fixed offsets starting at 16 in the raw buffer. The
 * payload holds a status word, a one-byte model, a one-byte revision, a four-byte serial number
 * and eleven 16-bit extended fields. The constructor writes the backing fields directly after the
 * base class has handled the same buffer. CreateCommandWithParameters then sends every value, in
 * buffer order, as a parameter of ID_TransSioCommCreate. The Description override adds none of
 * these fields, so they surface only through the properties and the database command.
 */
using System;
using System.Data.SqlClient;
using System.Diagnostics;
using TelmeVan.Data.SqlClient;

namespace TelmeVan.Access.Common.ReplyClasses.TransTypes
{
    [Serializable]
    public class TypeSIOComm : SCPReplyTransaction
    {
        private const int INDEX_TRANSACTION_ARG = 16;
        private const int INDEX_COMM_STATUS = INDEX_TRANSACTION_ARG;
        /// <summary>
        /// The comm status is two bytes, so the model byte sits at 18 and the revision byte at 19.
        /// </summary>
        private const int INDEX_SIO_MODEL = INDEX_COMM_STATUS + 2;
        private const int INDEX_REVISION = INDEX_SIO_MODEL + 1;
        /// <summary>
        /// The serial number starts at 20 and is four bytes wide, covering offsets 20 to 23.
        /// </summary>
        private const int INDEX_SERIAL_NUMBER = INDEX_REVISION + 1;

        /// <summary>
        /// The constructor assigns these backing fields directly rather than going through the
        /// property setters.
        /// </summary>
        private Int16 _CommStatus;
        private Byte _Model;
        private Byte _Revision;
        private Int32 _SioCommSerialNumber;
        private Int16 _ExtendedInfoValid;
        private Int16 _HardwareId;
        private Int16 _HardwareRevision;
        private Int16 _ProductId;
        private Int16 _ProductVersion;
        private Int16 _FirmwareBoot;
        private Int16 _FirmwareLoader;
        private Int16 _FirmwareAppCode;
        private Int16 _OemCode;
        private Int16 _EncConfig;
        private Int16 _EncKeyStatus;
        /// <summary>
        /// The extended fields start at 24, after the serial number's four bytes, and each one adds
        /// 2. That puts hardware id at 26, hardware revision at 28, product id at 30, product
        /// version at 32, boot at 34, loader at 36, app code at 38, OEM code at 40 and encryption
        /// config at 42.
        /// </summary>
        private const int INDEX_EXTENDED_INFO_VALID = INDEX_SERIAL_NUMBER + 4;
        private const int INDEX_HARDWARE_ID = INDEX_EXTENDED_INFO_VALID + 2;
        private const int INDEX_HARDWARE_REVISION = INDEX_HARDWARE_ID + 2;
        private const int INDEX_PRODUCT_ID = INDEX_HARDWARE_REVISION + 2;
        private const int INDEX_PRODUCT_VERSION = INDEX_PRODUCT_ID + 2;
        private const int INDEX_FIRMWARE_BOOT = INDEX_PRODUCT_VERSION + 2;
        private const int INDEX_FIRMWARE_LOADER = INDEX_FIRMWARE_BOOT + 2;
        private const int INDEX_FIRMWARE_APP_CODE = INDEX_FIRMWARE_LOADER + 2;
        private const int INDEX_OEM_CODE = INDEX_FIRMWARE_APP_CODE + 2;
        private const int INDEX_ENC_CONFIG = INDEX_OEM_CODE + 2;
        /// <summary>
        /// The key status offset follows the two-byte encryption config, at 44.
        /// </summary>
        private const int INDEX_ENCKEY_STATUS = INDEX_ENC_CONFIG + 2;

        // Data Properties

        public Int16 CommStatus
        {
            get
            {
                return _CommStatus;
            }
            set
            {
                _CommStatus = value;
            }
        }

        /// <summary>
        /// Model and Revision are single raw bytes, each in the range 0 to 255.
        /// </summary>
        public Byte Model
        {
            get
            {
                return _Model;
            }
            set
            {
                _Model = value;
            }
        }

        public Byte Revision
        {
            get
            {
                return _Revision;
            }
            set
            {
                _Revision = value;
            }
        }

        /// <summary>
        /// The SIO communications module's serial number
        /// </summary>
        public Int32 SioCommSerialNumber
        {
            get
            {
                return _SioCommSerialNumber;
            }
            set
            {
                _SioCommSerialNumber = value;
            }
        }

        public Int16 ExtendedInfoValid
        {
            get
            {
                return _ExtendedInfoValid;
            }
            set
            {
                _ExtendedInfoValid = value;
            }
        }

        public Int16 HardwareId
        {
            get
            {
                return _HardwareId;
            }
            set
            {
                _HardwareId = value;
            }
        }

        public Int16 HardwareRevision
        {
            get
            {
                return _HardwareRevision;
            }
            set
            {
                _HardwareRevision = value;
            }
        }

        public Int16 ProductId
        {
            get
            {
                return _ProductId;
            }
            set
            {
                _ProductId = value;
            }
        }

        public Int16 ProductVersion
        {
            get
            {
                return _ProductVersion;
            }
            set
            {
                _ProductVersion = value;
            }
        }

        public Int16 FirmwareBoot
        {
            get
            {
                return _FirmwareBoot;
            }
            set
            {
                _FirmwareBoot = value;
            }
        }

        public Int16 FirmwareLoader
        {
            get
            {
                return _FirmwareLoader;
            }
            set
            {
                _FirmwareLoader = value;
            }
        }

        public Int16 FirmwareAppCode
        {
            get
            {
                return _FirmwareAppCode;
            }
            set
            {
                _FirmwareAppCode = value;
            }
        }

        public Int16 OemCode
        {
            get
            {
                return _OemCode;
            }
            set
            {
                _OemCode = value;
            }
        }

        public Int16 EncConfig
        {
            get
            {
                return _EncConfig;
            }
            set
            {
                _EncConfig = value;
            }
        }

        public Int16 EncKeyStatus
        {
            get
            {
                return _EncKeyStatus;
            }
            set
            {
                _EncKeyStatus = value;
            }
        }

        /// <summary>
        /// Returns the base description unchanged; none of this class's parsed fields are appended.
        /// </summary>
        public override string Description
        {
            get
            {
                string s = base.Description;

                return s;
            }
        }

        /// <summary>
        /// The last read covers bytes 44 and 45, so any buffer of at least 46 bytes, including this
        /// zeroed 120-byte default, parses without error.
        /// </summary>
        public TypeSIOComm() : this(-1, new byte[120])
        {
        }

        public TypeSIOComm(Int16 Panel, byte[] baRawData) : base(Panel, baRawData)
        {
            try
            {
                // BitConverter reads in the host's byte order, so each multi-byte value is assumed
                // to be stored that way in the buffer.
                _CommStatus = BitConverter.ToInt16(baRawData, INDEX_COMM_STATUS);
                // Model and revision are plain byte reads, so byte order does not affect them.
                _Model = baRawData[INDEX_SIO_MODEL];
                _Revision = baRawData[INDEX_REVISION];
                // Bytes 20 to 23 are read as one signed 32-bit value, so a serial number with the
                // top bit set comes out negative.
                _SioCommSerialNumber = BitConverter.ToInt32(baRawData, INDEX_SERIAL_NUMBER);
                // The extended fields are read whatever value ExtendedInfoValid holds.
                _ExtendedInfoValid = BitConverter.ToInt16(baRawData, INDEX_EXTENDED_INFO_VALID);
                _HardwareId = BitConverter.ToInt16(baRawData, INDEX_HARDWARE_ID);
                _HardwareRevision = BitConverter.ToInt16(baRawData, INDEX_HARDWARE_REVISION);
                _ProductId = BitConverter.ToInt16(baRawData, INDEX_PRODUCT_ID);
                _ProductVersion = BitConverter.ToInt16(baRawData, INDEX_PRODUCT_VERSION);
                _FirmwareBoot = BitConverter.ToInt16(baRawData, INDEX_FIRMWARE_BOOT);
                _FirmwareLoader = BitConverter.ToInt16(baRawData, INDEX_FIRMWARE_LOADER);
                _FirmwareAppCode = BitConverter.ToInt16(baRawData, INDEX_FIRMWARE_APP_CODE);
                _OemCode = BitConverter.ToInt16(baRawData, INDEX_OEM_CODE);
                _EncConfig = BitConverter.ToInt16(baRawData, INDEX_ENC_CONFIG);
                _EncKeyStatus = BitConverter.ToInt16(baRawData, INDEX_ENCKEY_STATUS);
            }
            catch (Exception e)
            {
                // The exception's source and message are traced with the Constant labels, and the
                // exception is rethrown. A buffer shorter than 46 bytes therefore fails
                // construction instead of producing an object.
                Trace.WriteLine(Constant.LabelSource + e.Source + Constant.LabelDescription + e.Message);
                throw;
            }
        }

        protected override SqlCommand CreateCommandWithParameters(SqlConnection connection)
        {
            // Each value is copied from its property when this method runs, so changes made
            // through the setters after construction are what get sent.
            SqlCommand cmd = new SqlCommand("ID_TransSioCommCreate", connection);
            SqlParameter param = new SqlParameter("@Comm_Sts", System.Data.SqlDbType.SmallInt);
            SqlParamHelper.SetShort(param, this.CommStatus);
            cmd.Parameters.Add(param);

            // Model and Revision widen implicitly from byte to short, so their SmallInt values
            // stay within 0 to 255.
            param = new SqlParameter("@Model", System.Data.SqlDbType.SmallInt);
            SqlParamHelper.SetShort(param, this.Model);
            cmd.Parameters.Add(param);

            param = new SqlParameter("@Revision", System.Data.SqlDbType.SmallInt);
            SqlParamHelper.SetShort(param, this.Revision);
            cmd.Parameters.Add(param);

            // The serial number is the only Int-typed parameter here, so it goes through SetInt
            // instead of SetShort.
            param = new SqlParameter("@Ser_Num", System.Data.SqlDbType.Int);
            SqlParamHelper.SetInt(param, this.SioCommSerialNumber);
            cmd.Parameters.Add(param);

            // The eleven extended values follow in the same order as their buffer offsets, each
            // sent as SmallInt.
            param = new SqlParameter("@ExtendedInfoValid", System.Data.SqlDbType.SmallInt);
            SqlParamHelper.SetShort(param, this.ExtendedInfoValid);
            cmd.Parameters.Add(param);

            param = new SqlParameter("@HardwareID", System.Data.SqlDbType.SmallInt);
            SqlParamHelper.SetShort(param, this.HardwareId);
            cmd.Parameters.Add(param);

            param = new SqlParameter("@HardwareRevision", System.Data.SqlDbType.SmallInt);
            SqlParamHelper.SetShort(param, this.HardwareRevision);
            cmd.Parameters.Add(param);

            param = new SqlParameter("@ProductID", System.Data.SqlDbType.SmallInt);
            SqlParamHelper.SetShort(param, this.ProductId);
            cmd.Parameters.Add(param);

            param = new SqlParameter("@ProductVersion", System.Data.SqlDbType.SmallInt);
            SqlParamHelper.SetShort(param, this.ProductVersion);
            cmd.Parameters.Add(param);

            param = new SqlParameter("@FirmwareBoot", System.Data.SqlDbType.SmallInt);
            SqlParamHelper.SetShort(param, this.FirmwareBoot);
            cmd.Parameters.Add(param);

            param = new SqlParameter("@FirmwareLoader", System.Data.SqlDbType.SmallInt);
            SqlParamHelper.SetShort(param, this.FirmwareLoader);
            cmd.Parameters.Add(param);

            param = new SqlParameter("@FirmwareAppCode", System.Data.SqlDbType.SmallInt);
            SqlParamHelper.SetShort(param, this.FirmwareAppCode);
            cmd.Parameters.Add(param);

            param = new SqlParameter("@OEMCode", System.Data.SqlDbType.SmallInt);
            SqlParamHelper.SetShort(param, this.OemCode);
            cmd.Parameters.Add(param);

            param = new SqlParameter("@EncConfig", System.Data.SqlDbType.SmallInt);
            SqlParamHelper.SetShort(param, this.EncConfig);
            cmd.Parameters.Add(param);

            param = new SqlParameter("@EncKeyStatus", System.Data.SqlDbType.SmallInt);
            SqlParamHelper.SetShort(param, this.EncKeyStatus);
            cmd.Parameters.Add(param);

            return cmd;
        }

    }
}
