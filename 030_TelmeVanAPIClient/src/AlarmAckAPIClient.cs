/*
 * Declares the callback signature that receives alarm acknowledgement event arguments.
 */
using TelmeVan.APIClient.AlarmAckAPI;
using System.ServiceModel;
using System.ServiceModel.Channels;

namespace TelmeVan.APIClient
{
    public delegate void AlarmAckEventHandler(AlarmAckEventArgs e);
}
