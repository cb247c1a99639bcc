/*
 * Checks that the wrappers in TelmeVan.API.Objects copy the PremiSys entity fields they wrap and
 * find their Node in the data context by namespace and id. Each test opens its own in-memory
 * context, inserts and submits nodes, and only then builds the wrappers. A wrapper whose node is
 * absent gets a null Node and no possible actions.
 */
using System;
using System.Linq;
using TelmeVan.API.Enums;
using Xunit;
using Api = TelmeVan.API.Objects;
using Premisys = TelmeVan.Premisys;

namespace TelmeVan.API.Tests
{
    public class ApiObjectTests
    {
        /// <summary>
        /// Every node gets site node 1 as its parent and a fixed timestamp; callers supply the
        /// namespace, id and name.
        /// </summary>
        private static void AddNode(Premisys.IPremisysDataContext db, short namespaceId, short nodeId, string name)
        {
            db.Nodes.InsertOnSubmit(new Premisys.Node
            {
                NameSpace_ID = namespaceId, Node_ID = nodeId, Name = name,
                Parent_NameSpace_ID = NameSpaceIdEnum.Site, Parent_Node_ID = 1, Modified_TimeStamp = new DateTime(2024, 1, 2)
            });
        }

        [Fact]
        public void ApiObjectsAreBuiltFromTheEntityAndItsNode()
        {
            // Inside the using block DataContext is an in-memory context; disposing the returned
            // scope ends it, so each test starts empty.
            using (PremisysDataContextWrapper.UseMemoryContext())
            {
                var db = PremisysDataContextWrapper.DataContext;
                AddNode(db, NameSpaceIdEnum.Channel, 4, "Lobby channel");
                db.SubmitChanges();

                // Channel_ID 4 matches the Channel-namespace node inserted above, which supplies
                // channel.Node and its parent id 1.
                var channel = new Api.Channel(new Premisys.Channel
                {
                    Channel_ID = 4, SITE_ID = 1, PortNumber = 3001, BaudRate_ID = 38400, SCPReplyTimeout = 200,
                    TCPRetryConnectInterval = 10, RTSMode_ID = null, CommType_ID = 3, IsRedundant = true
                });

                Assert.Equal("Lobby channel", channel.Node.Name);
                Assert.Equal((short)1, channel.Node.ParentNodeId);
                Assert.Equal(3001, channel.PortNumber);
                Assert.Equal(38400, channel.BaudRate);
                // A null RTSMode_ID becomes RTSMode.Unknown, while CommType_ID 3 is cast straight
                // to the enum.
                Assert.Equal(RTSMode.Unknown, channel.RtsMode);
                Assert.Equal((CommType)3, channel.CommType);
                Assert.True(channel.Redundant);

                var door = new Api.Door(new Premisys.AccessControlReader
                {
                    ACR_ID = 5, Reader_Cfg_ID = 1, StrikeMode_ID = 1, REX0_SIO_ID = 11, REX1_SIO_ID = 12, REX0_Input_ID = 13, REX1_Input_ID = 14
                });
                Assert.Equal(new short?[] { 11, 12, 13, 14 }, new[] { door.Rex0IoBoardId, door.Rex1IoBoardId, door.Rex0InputId, door.Rex1InputId });

                // The cabinet's door ids are set where it reads them from its rack's floors.
                var rack = new Premisys.Cabinet();
                // Each id is written through reflection by property name and boxed as short, so
                // SetValue gets the property's type.
                foreach (var id in new[] { ("FrontAcrId", 21), ("FrontFloorId", 22), ("BackAcrId", 23), ("BackFloorId", 24) })
                    typeof(Premisys.Cabinet).GetProperty(id.Item1).SetValue(rack, (short)id.Item2);
                var cabinet = new Api.Cabinet(rack);
                Assert.Equal(new short[] { 21, 22, 23, 24 }, new[] { cabinet.FrontAcrId, cabinet.FrontFloorId, cabinet.BackAcrId, cabinet.BackFloorId });
            }
        }

        [Fact]
        public void PossibleActionsFollowTheNodesNamespace()
        {
            using (PremisysDataContextWrapper.UseMemoryContext())
            {
                var db = PremisysDataContextWrapper.DataContext;
                AddNode(db, NameSpaceIdEnum.ControlPoint, 7, "Relay");
                AddNode(db, NameSpaceIdEnum.MonitorPoint, 8, "Contact");
                db.SubmitChanges();

                var controlPoint = new Api.ControlPoint(new Premisys.ControlPoint { ControlPoint_ID = 7, SCP_ID = 2, Mercury_ControlPoint_Index = 0 });
                var monitorPoint = new Api.MonitorPoint(new Premisys.MonitorPoint { MonitorPoint_ID = 8, SCP_ID = 2, Mercury_MonitorPoint_Index = 1, MonitorPointMode_ID = 0, LogFunctionCode_ID = 0 });
                // No MonitorPoint node with id 9 exists, so this wrapper has a null Node and an
                // empty PossibleActions.
                var withoutNode = new Api.MonitorPoint(new Premisys.MonitorPoint { MonitorPoint_ID = 9, SCP_ID = 2, Mercury_MonitorPoint_Index = 2, MonitorPointMode_ID = 0, LogFunctionCode_ID = 0 });

                Assert.Equal(new[] { ActionType.ControlPointControl }, controlPoint.PossibleActions.ToArray());
                Assert.Equal(new[] { ActionType.MonitorPointMask }, monitorPoint.PossibleActions.ToArray());
                Assert.Null(withoutNode.Node);
                Assert.Empty(withoutNode.PossibleActions);
            }
        }
    }
}
