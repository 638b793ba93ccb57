/*
 * Extension methods that pick the tree icon for component and position items in the wizard. The
 * static constructor loads five icons once from pack URIs in the HIT.PartCommunity assembly. The
 * view-model overloads read Component or Position and IsSelected, then forward to the model
 * overloads, which map them to a cached icon. A component without a parent gets the root icon
 * whatever its selection state, while other components and all positions get a selected or
 * unselected variant.
 */
using System;
using System.Windows.Media;
using SellaVia.Data;
using HIT.Contract;
using HIT.Windows.ViewModels;

namespace HIT.Windows.Providers
{
    static class ImageSourceProvider
    {
        static readonly ImageSource POSITION;
        static readonly ImageSource COMPONENT;
        static readonly ImageSource ROOT;
        static readonly ImageSource POSITIONSELECTED;
        static readonly ImageSource COMPONENTSELECTED;

        static ImageSourceProvider()
        {
            if (POSITION == null || COMPONENT == null || ROOT == null)
            {
                // Any exception during loading is swallowed. Icons after the one that failed stay
                // null, and the getters then return null instead of throwing. A conversion that
                // yields something other than an ImageSource also gives null through as.
                try
                {
                    POSITION = new ImageSourceConverter().ConvertFromString("pack://application:,,,/HIT.PartCommunity;component/Images/Position.ico") as ImageSource;
                    COMPONENT = new ImageSourceConverter().ConvertFromString("pack://application:,,,/HIT.PartCommunity;component/Images/Component.ico") as ImageSource;
                    ROOT = new ImageSourceConverter().ConvertFromString("pack://application:,,,/HIT.PartCommunity;component/Images/Folder_open.ico") as ImageSource;

                    POSITIONSELECTED = new ImageSourceConverter().ConvertFromString("pack://application:,,,/HIT.PartCommunity;component/Images/Position_Select.ico") as ImageSource;
                    COMPONENTSELECTED = new ImageSourceConverter().ConvertFromString("pack://application:,,,/HIT.PartCommunity;component/Images/Component_Select.ico") as ImageSource;
                }
                catch (Exception)
                {
                }
            }
        }

        public static ImageSource GetImageSource(this ComponentTreeItemViewModel viewModel)
        {
            return GetImageSource(viewModel.Component, viewModel.IsSelected);
        }

        public static ImageSource GetImageSource(this StructureComponent component, bool isSelected)
        {
            if (component.Parent == null)
            {
                return ROOT;
            }

            if (!isSelected)
            {
                return COMPONENT;
            }
            else
            {
                return COMPONENTSELECTED;
            }
        }

        public static ImageSource GetImageSource(this PositionTreeItemViewModel viewModel)
        {
            // The cast makes overload resolution pick the IPosition overload below.
            return GetImageSource((IPosition)viewModel.Position, viewModel.IsSelected);
        }

        public static ImageSource GetImageSource(this IPosition position, bool isSelected)
        {
            if (!isSelected)
            {
                return POSITION;
            }
            else
            {
                return POSITIONSELECTED;
            }
        }
    }
}
