/*
 * Holds the stored procedure name ID_Command_109, its @SCP_ID parameter and the column names it
 * uses. These cover identity and index fields, point counts, serial number halves, port and
 * channel settings, and the "next" counts and indexes tied to a sister record.
 */
namespace TelmeVan.Common.DBConstant;

public class __Cmd_109
{
    public const string SPCommandSIOConfiguration = "ID_Command_109";
    public const string SPParamSCPID = "@SCP_ID"; 
    public const string ColumnSITEID = "SITE_ID";
    public const string ColumnChannelID = "Channel_ID";
    public const string ColumnSCPID = "SCP_ID";
    public const string ColumnSCPTypeID = "SCPType_ID";
    public const string ColumnSIOID = "SIO_ID";
    public const string ColumnMercurySIOIndex = "Mercury_SIO_Index";
    /// <summary>
    /// Member names and values differ here. ColumnNumOfInputs, ColumnNumOfOutputs and
    /// ColumnNumOfReaders hold "InputCnt", "OutputCnt" and "ReaderCnt", so search by the value when
    /// matching against the database.
    /// </summary>
    public const string ColumnNumOfInputs = "InputCnt";
    public const string ColumnNumOfOutputs = "OutputCnt";
    public const string ColumnNumOfReaders = "ReaderCnt";
    public const string ColumnSIOTypeID = "SIOType_ID";
    public const string ColumnRevision = "Revision";
    /// <summary>
    /// The serial number is split over two columns, a low part and a high part.
    /// </summary>
    public const string ColumnSERNUMLOW = "SER_NUM_LOW";
    public const string ColumnSERNUMHIGH = "SER_NUM_HIGH";
    public const string ColumnEnable = "Enable";
    public const string ColumnPort = "Port";
    public const string ColumnChannelOut = "Channel_Out";
    public const string ColumnChannelIn = "Channel_In";
    public const string ColumnPhysicalAddress = "PhysicalAddress";
    public const string ColumnMaxSIORetryCount = "MaxSIORetryCount";
    public const string ColumnReverse = "Reverse";
    /// <summary>
    /// These three count columns pair with the three Mercury_SIO_Next*_Index columns below, one
    /// pair each for input, output and reader.
    /// </summary>
    public const string ColumnNumOfSioNextIn = "NumOfSioNextIn";
    public const string ColumnNumOfSioNextOut = "NumOfSioNextOut";
    public const string ColumnNumOfSioNextRdr = "NumOfSioNextRdr";
    public const string ColumnSisterSIOId = "SisterSIO_ID"; 
    public const string ColumnMercurySioNextInputIndex = "Mercury_SIO_NextInput_Index";
    public const string ColumnMercurySioNextOutputIndex = "Mercury_SIO_NextOutput_Index";
    public const string ColumnMercurySioNextReaderIndex = "Mercury_SIO_NextReader_Index";
    public const string ColumnComputerName = "ComputerName";
}
