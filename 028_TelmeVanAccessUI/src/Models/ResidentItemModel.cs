/*
 * Wraps a node as a selectable row, exposing its name and a door-or-group label and raising
 * PropertyChanged when Selected is set. Two items are equal when their nodes are equal.
 */
using System;
using System.ComponentModel;
using TelmeVan.Premisys;

namespace TelmeVan.AccessUI.Models
{
    public class ResidentItemModel : INotifyPropertyChanged
    {
        private bool _selected;
        public ResidentItemModel(Node node)
        {
            Node = node;
        }
        public bool Selected
        {
            get { return _selected; }
            set
            {
                _selected = value;
                // Raised on every set, even when the value does not change.
                NotifyPropertyChanged("Selected");
            }
        }
        public string Name
        {
            get { return Node.Name; }
        }
        public string Type
        {
            get
            {
                // Namespace 203 is labelled a door; every other namespace, known or not, is
                // labelled a group.
                switch (Node.NameSpace_ID)
                {
                    case 203:
                        return ResUI.ResidentItemTypeDoor;
                    default:
                        return ResUI.ResidentItemTypeGroup;
                }
            }
        }

        public Node Node { get; }

        public event PropertyChangedEventHandler PropertyChanged;

        private void NotifyPropertyChanged(string p)
        {
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(p));
        }

        protected bool Equals(ResidentItemModel other)
        {
            // object.Equals handles a null Node on either side, and GetHashCode returns 0 for a
            // null Node to match.
            return Equals(Node, other.Node);
        }

        public override bool Equals(object obj)
        {
            if (ReferenceEquals(null, obj)) return false;
            if (ReferenceEquals(this, obj)) return true;
            return obj.GetType() == GetType() && Equals((ResidentItemModel)obj);
        }

        public override int GetHashCode()
        {
            return Node?.GetHashCode() ?? 0;
        }
    }
}
