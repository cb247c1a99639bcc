/*
 * Lists the child items the platform configuration holds under a camera and wraps each one as a
 * Preset that keeps the item's FQID, name, position and owning camera; CameraModel.Presets calls
 * Enumerate once and caches the result.
 */
using System;
using System.Collections.Generic;
using VideoOS.Platform;

namespace MilestonePlugin.Models
{
    public class Preset
    {
        public Preset(FQID id, string label, CameraModel camera)
        {
            Id = id;
            Label = label;
            Camera = camera;
        }

        public FQID Id { get; private set; }

        public string Label { get; private set; }

        public CameraModel Camera { get; private set; }

        public int Index { get; private set; }


        public static List<Preset> Enumerate(CameraModel camera)
        {
            var api = new MilestoneApiWrapper();
            // Logs in first when the server is not connected; the IsConnected check itself builds
            // a Uri from the server's host.
            if (!camera.Server.IsConnected)
            {
                api.TestLogin(camera.Server);
            }

            Guid deviceGuid;
            Guid.TryParse(camera.DeviceId, out deviceGuid);
            var item = Configuration.Instance.GetItem(deviceGuid, Kind.Camera);

            var presets = new List<Preset>();
            var children = item.GetChildren();

            var childrenCount = children.Count;
            // With no children the list still holds one placeholder whose Id is null and whose
            // Index stays 0, so callers always get at least one entry.
            if (childrenCount == 0)
            {
                var preset = new Preset(null, "No Presets Found", camera);
                presets.Add(preset);
            }
            else
            {
                for (var i = 0; i < childrenCount; i++)
                {
                    var preset = new Preset(children[i].FQID, children[i].Name, camera);
                    preset.Index = i;
                    presets.Add(preset);
                }
            }

            return presets;
        }

        public override string ToString()
        {
            // Casting to object forces a plain reference check for null; the placeholder preset
            // therefore prints as an empty string.
            if((object)this.Id == null)
            {
                return string.Empty;
            }

            return this.Id.ObjectIdString;
        }

    }
}
