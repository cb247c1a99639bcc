/*
 * Represents an inclusive range of IPv4 addresses and works out which parts of it are still free.
 * The constructor puts the two endpoints in order, and Count, IsIpAddressInRange and the gap
 * search all treat both ends as included. AvailableIpAddressRanges calls UsedAddresses to get the
 * assigned addresses inside the range from the database. It then sorts them by their comparable
 * long values and returns the gaps around and between them. CreateIpAddress turns a long back into
 * an address for each gap's edges.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Net;
using System.Net.NetworkInformation;
using System.Net.Sockets;
using TelmeVan.Extensions;
using TelmeVan.Premisys;

namespace TelmeVan.AccessUI
{
    public class IpAddressRange
    {
        public IPAddress StartAddress { get; private set; }

        public IPAddress EndAddress { get; private set; }

        public long Count
        {
            get
            {
                long returnValue = 0;
                returnValue = EndAddress.ToComparableLong() - StartAddress.ToComparableLong() + 1;
                return returnValue;
            }
        }

        public IpAddressRange(IPAddress startAddress, IPAddress endAddress)
        {
            // Endpoints given in either order are swapped so StartAddress is never above
            // EndAddress.
            if (startAddress.CompareTo(endAddress) > 0)
            {
                StartAddress = endAddress;
                EndAddress = startAddress;
            }
            else
            {
                StartAddress = startAddress;
                EndAddress = endAddress;
            }
        }

        public bool IsIpAddressInRange(IPAddress address)
        {
            // True when the address is on either endpoint or between them.
            return !((StartAddress.CompareTo(address) > 0) || (EndAddress.CompareTo(address) < 0));
        }

        public List<IPAddress> UsedAddresses()
        {
            List<IPAddress> returnValues = new List<IPAddress>();
            using (var dataContext = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                List<IPAddress> allUsedIPAddresses = new List<IPAddress>();
                // Loads every assignment that has an address into memory, then filters to this
                // range on the client.
                allUsedIPAddresses = dataContext.SIOIpAssignments
                                                .Where(ip => ip.IpAddress.HasValue)
                                                .Select(ip => new IPAddress(ip.IpAddress.Value)).ToList();
                returnValues = allUsedIPAddresses.Where(ipAddress => ipAddress.CompareTo(StartAddress) >= 0 &&
                                                                     ipAddress.CompareTo(EndAddress) <= 0).ToList();
            }
            return returnValues;
        }

        public List<IpAddressRange> AvailableIpAddressRanges()
        {
            List<IpAddressRange> returnValues = new List<IpAddressRange>();
            List<IPAddress> usedAddresses = UsedAddresses();

            // When the used addresses fill the whole range, an empty list is returned.
            if (usedAddresses.Count < Count)
            {
                if (usedAddresses.Count > 0)
                {
                    SortedDictionary<long, IPAddress> sortedPairs = new SortedDictionary<long, IPAddress>();
                    foreach (var ipAddress in usedAddresses)
                    {
                        // SortedDictionary.Add throws ArgumentException if two assignments share
                        // the same address.
                        sortedPairs.Add(ipAddress.ToComparableLong(), ipAddress);
                    }

                    List<KeyValuePair<long, IPAddress>> sortedUsedAddresses = sortedPairs.ToList();
                    IPAddress a1;
                    IPAddress a2;

                    // Check first sorted entry
                    a1 = StartAddress;
                    a2 = sortedUsedAddresses[0].Value;
                    // Adds a leading gap only when the lowest used address is above StartAddress.
                    if (a2.ToComparableLong() - a1.ToComparableLong() > 0)
                    {
                        returnValues.Add(new IpAddressRange(a1, CreateIpAddress(a2.ToComparableLong() - 1)));
                    }

                    // Check last sorted entry
                    a1 = sortedUsedAddresses[sortedUsedAddresses.Count - 1].Value;
                    a2 = EndAddress;
                    // Adds a trailing gap only when the highest used address is below EndAddress.
                    if (a2.ToComparableLong() - a1.ToComparableLong() > 0)
                    {
                        returnValues.Add(new IpAddressRange(CreateIpAddress(a1.ToComparableLong() + 1), a2));
                    }

                    // Check middle sorted entries
                    if (sortedUsedAddresses.Count > 1)
                    {
                        for (int index = 0; index <= sortedUsedAddresses.Count - 2; index++)
                        {
                            KeyValuePair<long, IPAddress> pairA = sortedUsedAddresses[index];
                            KeyValuePair<long, IPAddress> pairB = sortedUsedAddresses[index + 1];
                            a1 = pairA.Value;
                            a2 = pairB.Value;
                            // Neighbours that differ by exactly 1 leave no gap. For the range .1
                            // to .10 with .3, .4 and .8 used, the result is .1 to .2, .9 to .10,
                            // then .5 to .7, so the middle gaps come after the two end gaps.
                            if (a2.ToComparableLong() - a1.ToComparableLong() > 1)
                            {
                                returnValues.Add(new IpAddressRange(CreateIpAddress(a1.ToComparableLong() + 1), CreateIpAddress(a2.ToComparableLong() - 1)));
                            }
                        }
                    }
                }
                else
                {
                    // Nothing in the range is used, so this same instance is returned as the only
                    // free range.
                    returnValues.Add(this);
                }
            }
            return returnValues;
        }

        /// <summary>
        /// Takes the low 32 bits, least significant byte last, so 0x0A000005 becomes 10.0.0.5.
        /// </summary>
        private static IPAddress CreateIpAddress(long reverseIp)
        {
            IPAddress returnAddress = null;

            byte[] byteAddress = new byte[4];
            long reverseIpValue = reverseIp;
            byteAddress[3] = (byte)(reverseIpValue % 256);
            reverseIpValue >>= 8;
            byteAddress[2] = (byte)(reverseIpValue % 256);
            reverseIpValue >>= 8;
            byteAddress[1] = (byte)(reverseIpValue % 256);
            reverseIpValue >>= 8;
            byteAddress[0] = (byte)(reverseIpValue % 256);
            reverseIpValue >>= 8;
            returnAddress = new IPAddress(byteAddress);

            return returnAddress;
        }

        [Localizable(false)]
        public override string ToString()
        {
            string returnValue;
            // A range of one address prints as that address alone; otherwise the two ends are
            // joined with "::".
            if (StartAddress.CompareTo(EndAddress) == 0)
            {
                returnValue = StartAddress.ToString();
            }
            else
            {
                returnValue = String.Format("{0}::{1}", StartAddress.ToString(), EndAddress.ToString());
            }
            return returnValue;
        }
    }
}
