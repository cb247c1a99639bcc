/*
 * Wraps a LinkedPoint for display in a list, passing name fields through read-only and writing the
 * two flags straight into the model, so ticks land in the caller's point list. The flag setters
 * keep one rule: a default point is always linked.
 */
using TelmeVan.AccessUI.Objects;
using TelmeVan.Common.Wpf;
using System;

namespace TelmeVan.AccessUI.Wpf.ViewModels
{
   public class LinkedPointViewModel : NotifyPropertyChangedBase
    {
       private LinkedPoint _LinkedPointModel;
        public LinkedPointViewModel(LinkedPoint model)
        {
            _LinkedPointModel = model;
        }
        /// <summary>
        /// Unlinking also clears the default, so a point that was linked and default becomes
        /// neither.
        /// </summary>
        public bool IsLinked
        {
            get 
            {
                return _LinkedPointModel.IsLinked;
            }
            set
            {
                // An unchanged value returns early and raises no notifications.
                if (_LinkedPointModel.IsLinked == value) return;
                _LinkedPointModel.IsLinked = value;
                if (!value) _LinkedPointModel.IsDefault = value;
                OnPropertyChanged("IsLinked");
                // Both notifications are raised because either flag may have changed.
                OnPropertyChanged("IsDefault");
            }
        }
        /// <summary>
        /// Marking a point default also links it, while clearing default leaves the link in place.
        /// </summary>
        public bool IsDefault
        {
            get
            {
                return _LinkedPointModel.IsDefault;
            }
            set
            {
                if (_LinkedPointModel.IsDefault == value) return;
                _LinkedPointModel.IsDefault = value;
                if (value) _LinkedPointModel.IsLinked = value;
                OnPropertyChanged("IsDefault");
                OnPropertyChanged("IsLinked");
            }
        }

        public string Site_Name 
        {
            get
            {
                return _LinkedPointModel.Site_Name;
            }

        }
        public String Channel_Name
        {
            get
            {
                return _LinkedPointModel.Channel_Name;
            }

        }
        public string Controller_Name
        {
            get
            {
                return _LinkedPointModel.Controller_Name;
            }
        }
        public string Point_Type
        {
            get
            {
                return _LinkedPointModel.Point_Type;
            }

        }
        public string Point_Name
        {
            get
            {
                return _LinkedPointModel.Point_Name;
            }

        }
    }
}
