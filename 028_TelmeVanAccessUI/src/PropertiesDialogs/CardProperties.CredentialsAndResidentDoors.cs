/*
 * Lets the user view and edit a card's resident-door credential commands and shows how much
 * command space is left. LoadCredentialCommands builds the _commandData binding list and binds it
 * to the grid. The add, block and replace handlers open a dialog, build a CredentialCommand,
 * append it to that list and refresh the space label. Each command's display name comes from door
 * or door-group lookups read fresh from the system database. _commandData must exist before any
 * add handler runs, so LoadCredentialCommands has to be called first. A small card-database lookup
 * cache and an NDE card-format combo loader sit alongside.
 */
using TelmeVan.Access.Common.Dto;
using TelmeVan.Access.Common.Enums;
using TelmeVan.Access.Common.Results;
using TelmeVan.AccessUI.CredentialCommands;
using TelmeVan.Premisys;
using TelmeVan.Premisys.Nde;
using TelmeVan.Properties;
using TelmeVan.Scheduling;
using TelmeVan.Scheduling.UI;
using TelmeVan.Utilities;
using TelmeVan.Utilities.Extensions;
using TelmeVan.Utilities.Linq;
using TelmeVan.WinFormsUI;
using TelmeVan.WinFormsUI.Controls;
using TelmeVanUpdater;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Linq.Expressions;
using System.Runtime.CompilerServices;
using System.ServiceModel;
using System.Windows.Forms;
using CredentialCommand = TelmeVan.AccessUI.CredentialCommands.CredentialCommand;

#pragma warning disable 1591

namespace TelmeVan.AccessUI.PropertiesDialogs
{
    using CardDatabase = TelmeVan.Premisys.CardDatabase;

public partial class CardProperties : Form
{
    private static readonly DataGridViewCellStyle AccessGroupTextBoxCellStyle = new DataGridViewCellStyle
    {
        ForeColor = Color.Black,
        Alignment = DataGridViewContentAlignment.MiddleLeft
    };

    /// <summary>
    /// Reads every card database row once, in the constructor, and answers later per-id lookups
    /// from that in-memory list.
    /// </summary>
    private class CardDatabasesCache
    {
        List<Premisys.CardDatabase> _cardDatabases;
        public CardDatabasesCache()
        {
            // ToList runs the query while the context is still open, so the list stays usable
            // after the context is disposed.
            using (var context = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                _cardDatabases = (from cardDatabase in context.CardDatabases select cardDatabase).ToList();
            }
        }
        public short GetAccessLevelsPerCard(short CardDataBase_ID)
        {
            // Single throws if no card database has this id, or if more than one does.
            return _cardDatabases.Single(a => a.CardDataBase_ID == CardDataBase_ID).AccessLevelsPerCard;
        }
        public int GetNumberOfCards(short CardDataBase_ID)
        {
            return _cardDatabases.Single(a => a.CardDataBase_ID == CardDataBase_ID).NumberOfCards;
        }
    }

    #region Event Handlers

    private void LoadNdeCardFormats(EngageCardFormats.Nde.LockCardFormat cardFormat)
    {
        // Each entry of SyderoLookup.CardFormats becomes a (name, format) tuple, so the combo
        // shows the key and carries the format as its value.
        _comboBoxNdeCardFormat.DataSource = EngageCardFormats.SyderoLookup.CardFormats.Select(cf => new Tuple<string, EngageCardFormats.Nde.LockCardFormat>(cf.Key, cf.Value)).ToList();
        _comboBoxNdeCardFormat.DisplayMember = "item1";
        _comboBoxNdeCardFormat.ValueMember = "item2";
        // Preselects the tuple whose format equals the card's own format; when none matches,
        // FirstOrDefault yields null and that is assigned.
        _comboBoxNdeCardFormat.SelectedItem = _comboBoxNdeCardFormat.Items.Cast<Tuple<string, EngageCardFormats.Nde.LockCardFormat>>().FirstOrDefault(s => s.Item2 == cardFormat);
    }

    private void _buttonResidentDoorAdd_Click(object sender, EventArgs e)
    {
        // The command is built only while CommandCount is below MaxCommands; otherwise the user
        // gets the not-enough-space message.
        if (CommandCount < MaxCommands)
        {
            using (var dialog = new AddDoorOrGroupCredentialDialog())
            {
                var result = dialog.ShowDialog();
                if (result == DialogResult.OK)
                {
                    // Both lookups are queried only after the dialog returns OK, so a name is
                    // resolved against current database contents.
                    var residentDoors = GetResidentDoors();
                    var residentGroups = GetResidentDoorGroups();

                    // CommandId 0 marks a command that has not been saved yet, and an Add
                    // command's assignment is the card's own number.
                    var command = new CredentialCommand
                    {
                        CommandId = 0,
                        CredentialNumber = _card.CardNumber,
                        AssignmentType = dialog.ItemType,
                        AssignmentId = (short)dialog.ItemId.GetValueOrDefault(),
                        Command = (int)CredentialCommandType.Add,
                        CredentialAssignment = _card.CardNumber
                    };

                    // The assignment type selects the lookup: a door id goes to residentDoors and
                    // anything else to residentGroups. An id missing from the chosen dictionary
                    // throws KeyNotFoundException. A null ItemId was already turned into id 0
                    // above.
                    var name = command.AssignmentType == ((DataSourceDto<short>)PremisysCredentialCommandAssignmentType.DoorValue).Id
                        ? residentDoors[command.AssignmentId]
                        : residentGroups[command.AssignmentId];


                    // Adding to the bound list shows the new row in the grid at once, and the
                    // label recalculation then counts it.
                    _commandData.Add(new CommandData(command, name));
                    CalculateCredentialSpaceRemaining();
                }
            }
        }
        else
        {
            MessageBox.Show(ResUI.NotEnoughSpace, ResUI.CannotAddCommand);
        }
    }
    private void _buttonCredentialBlock_Click(object sender, EventArgs e)
    {
        if (CommandCount < MaxCommands)
        {
            using (var dialog = new BlockCredentialDialog())
            {
                var result = dialog.ShowDialog();
                if (result == DialogResult.OK)
                {
                    var residentDoors = GetResidentDoors();
                    var residentGroups = GetResidentDoorGroups();

                    // A Block command takes its credential data from the dialog's card: number,
                    // NDE format, and site and issue codes, each 0 when null.
                    var command = new CredentialCommand
                    {
                        CommandId = 0,
                        CredentialNumber = _card.CardNumber,
                        AssignmentType = dialog.ItemType,
                        AssignmentId = (short)dialog.ItemId.GetValueOrDefault(),
                        Command = (int)CredentialCommandType.Block,
                        CredentialAssignment = dialog.Card.Card_Number,
                        AssignmentFormat = dialog.Card.NdeCardFormat,
                        AssignmentSiteCode = dialog.Card.SiteCode.GetValueOrDefault(),
                        AssignmentIssueCode = dialog.Card.EngageIssueCode.GetValueOrDefault()

                    };

                    var name = command.AssignmentType == ((DataSourceDto<short>)PremisysCredentialCommandAssignmentType.DoorValue).Id
                        ? residentDoors[command.AssignmentId]
                        : residentGroups[command.AssignmentId];


                    _commandData.Add(new CommandData(command, name));
                    CalculateCredentialSpaceRemaining();
                }
            }
        }
        else
        {
            MessageBox.Show(ResUI.NotEnoughSpace, ResUI.CannotAddCommand);
        }
    }

    private void _buttonCredentialReplace_Click(object sender, EventArgs e)
    {
        // This check needs one more free slot than add or block. With MaxCommands 10 and
        // CommandCount 9, add is allowed (9 < 10) but replace is refused (10 < 10 is false).
        if (CommandCount + 1 < MaxCommands)
        {
            // Starts from the number typed in the card number box. If that text is not a valid
            // long, such as an empty box, the stored card number is passed to the dialog instead.
            if (!long.TryParse(_textBoxCardNumber.Text, out var cardNumber))
            {
                cardNumber = _card.CardNumber;
            }
            using (var dialog = new ReplaceCredentialDialog(cardNumber))
            {
                var result = dialog.ShowDialog();
                if (result == DialogResult.OK)
                {
                    var residentDoors = GetResidentDoors();
                    var residentGroups = GetResidentDoorGroups();

                    var command = new CredentialCommand
                    {
                        CommandId = 0,
                        CredentialNumber = _card.CardNumber,
                        AssignmentType = dialog.ItemType,
                        AssignmentId = (short)dialog.ItemId.GetValueOrDefault(),
                        Command = (int)CredentialCommandType.Replace,
                        CredentialAssignment = dialog.Card.Card_Number,
                        AssignmentFormat = dialog.Card.NdeCardFormat,
                        AssignmentSiteCode = dialog.Card.SiteCode.GetValueOrDefault(),
                        AssignmentIssueCode = dialog.Card.EngageIssueCode.GetValueOrDefault()

                    };

                    var name = command.AssignmentType == ((DataSourceDto<short>)PremisysCredentialCommandAssignmentType.DoorValue).Id
                        ? residentDoors[command.AssignmentId]
                        : residentGroups[command.AssignmentId];


                    _commandData.Add(new CommandData(command, name));
                    CalculateCredentialSpaceRemaining();
                }
            }
        }
        else
        {
            MessageBox.Show(ResUI.NotEnoughSpace, ResUI.CannotAddCommand);
        }
    }

    private void _buttonDeleteCommand_Click(object sender, EventArgs e)
    {
        if (_dataGridViewCredentialCommands.SelectedRows.Count > 0)
        {
            // Only the first selected row is removed, even when several are selected. Because the
            // grid is bound to _commandData, removing the row also removes the command from the
            // list.
            _dataGridViewCredentialCommands.Rows.Remove(_dataGridViewCredentialCommands.SelectedRows[0]);
            CalculateCredentialSpaceRemaining();
        }
    }
    #endregion

    #region Data load and calculation routines
    private void LoadCredentialCommands()
    {
        // A new list replaces any previous one, so calling this again reloads from _card.Commands
        // and drops unsaved edits held only in the old list.
        _commandData = new System.ComponentModel.BindingList<CommandData>();

        var residentDoors = GetResidentDoors();
        var residentGroups = GetResidentDoorGroups();

        foreach (var command in _card.Commands)
        {
            var name = command.AssignmentType == ((DataSourceDto<short>)PremisysCredentialCommandAssignmentType.DoorValue).Id
                ? residentDoors[command.AssignmentId]
                : residentGroups[command.AssignmentId];

            // Each stored command is wrapped in a new CredentialCommand built from it, paired with
            // its resolved door or group name.
            _commandData.Add(new CommandData(new CredentialCommand(command), name));
        }

        _columnCommand.DataPropertyName = "CommandType";
        _columnCredentialData.DataPropertyName = "CredentialData";

        // Column generation is turned off before DataSource is set, so only the designer columns
        // appear, fed by the property names set above.
        _dataGridViewCredentialCommands.AutoGenerateColumns = false;
        _dataGridViewCredentialCommands.DataSource = _commandData;

        CalculateCredentialSpaceRemaining();
    }

    private static Dictionary<int, string> GetResidentDoors()
    {
        using (var context = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
        {
            // Joins resident-door nodes to their readers on Node_ID = ACR_ID and drops readers
            // without a DoorId, so each entry is keyed by door id and holds the node name.
            var doors = from node in context.Nodes
                        where node.NameSpace_ID == LockType.ResidentDoor.NameSpaceId()
                        join acr in context.AccessControlReaders
                        on node.Node_ID equals acr.ACR_ID
                        where acr.DoorId != null
                        select new { node, acr };

            // ToDictionary runs the query before the context is disposed, and it throws
            // ArgumentException if two readers share a DoorId.
            return doors.ToDictionary(door => door.acr.DoorId.Value, door => door.node.Name);
        }
    }

    private static Dictionary<short, string> GetResidentDoorGroups()
    {
        using (var context = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
        {
            // Groups are matched to their nodes by ResidentDoorGroupId, but the result is keyed by
            // ResidentDoorGroupNoTourId, the id that command AssignmentId values are looked up
            // with.
            var groups = from @group in context.ResidentDoorGroups
                         join node in context.Nodes.Where(x => x.NameSpace_ID == NameSpace.ResidentDoorGroups.Id())
                         on @group.ResidentDoorGroupId equals node.Node_ID
                         select new { Id = @group.ResidentDoorGroupNoTourId, Name = node.Name };

            return groups.ToDictionary(x => x.Id, x => x.Name);
        }
    }

    private void CalculateCredentialSpaceRemaining()
    {
        // Integer math, so the percentage used is truncated and the remainder shown is rounded up.
        // For example, with 3 of 8 commands used, 300 / 8 = 37, so 63 is shown.
        _labelSpaceRemaining.Text = string.Format(ResUI.SpaceRemainingLabel, string.Format("{0}", 100 - ((CommandCount * 100) / MaxCommands)));
    }
    #endregion

    private void CardProperties_Shown(object sender, EventArgs e)
    {
        // When card numbers are generated automatically, focus goes straight to the card data box
        // instead of the number box.
        if (_cardEntrySettings.IsAutoGeneratingCardNumber)
        {
            _textBoxCardData.Focus();
            return;
        }
    }
}
}

#pragma warning restore 1591
