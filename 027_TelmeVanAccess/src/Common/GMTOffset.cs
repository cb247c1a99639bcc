namespace TelmeVan.Access.Common;

/// <summary>
/// Each value is the offset in seconds with the sign reversed: GMT-5 is 18000 (5 × 3600) and GMT+1
/// is -3600.
/// </summary>
public enum GMTOffset
{
    //GMT -12 
    GMT_Minus_12 = 43200,
    //GMT -11 
    GMT_Minus_11 = 39600,
    //GMT -10 
    GMT_Minus_10 = 36000,
    //GMT  -9 
    GMT_Minus_9 = 32400,
    //GMT  -8 
    GMT_Minus_8 = 28800,
    //GMT  -7 
    GMT_Minus_7 = 25200,
    //GMT  -6 
    GMT_Minus_6 = 21600,
    //GMT  -5 
    GMT_Minus_5 = 18000,
    //GMT  -4 
    GMT_Minus_4 = 14400,
    //GMT  -3 
    GMT_Minus_3 = 10800,
    //GMT  -2 
    GMT_Minus_2 = 7200,
    //GMT  -1 
    GMT_Minus_1 = 3600,
    //GMT
    GMT_NoOffset = 0,
    //GMT  +1 
    GMT_Plus_1 = -3600,
    //GMT  +2 
    GMT_Plus_2 = -7200,
    //GMT  +3 
    GMT_Plus_3 = -10800,
    //GMT  +4 
    GMT_Plus_4 = -14400,
    //GMT  +5 
    GMT_Plus_5 = -18000,
    //GMT  +6 
    GMT_Plus_6 = -21600,
    //GMT  +7 
    GMT_Plus_7 = -25200,
    //GMT  +8 
    GMT_Plus_8 = -28800,
    //GMT  +9 
    GMT_Plus_9 = -32400,
    //GMT  +10 
    GMT_Plus_10 = -36000,
    //GMT  +11 
    GMT_Plus_11 = -39600,
    //GMT  +12  
    GMT_Plus_12 = -43200,
    //GMT  +13  
    GMT_Plus_13 = -46800,
}
