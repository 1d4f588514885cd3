/*
 * Caches preview images of one mesh, one slot per camera view and preview size pair, and renders
 * each slot on its first request through the supplied callback. The indexer turns the two enum
 * values straight into array indexes. On a miss, if the mesh's resource file is not an application
 * resource, it streams that file, renders a square image and stores it. Setting Mesh or calling
 * ResetImages disposes and clears every slot. The frame flags choose which animation frame later
 * renders use, but changing them leaves images already cached in place.
 */
using System;
using System.Drawing;
using ELDENIA.Arena.UI.Visualization.StreamConversions;
using ELDENIA.Arena.UI.Services.Visualization;
using ELDENIA.Arena.UI.Visualization;
using ELDENIA.Arena3D.Design;
using ELDENIA.ADK.UI;

namespace ELDENIA.Arena.UI.Visualization
{
    public class ImageCacheItem
    {
        bool m_IsFrameBeginSelected;
        private CreatePreviewImageCommand m_createCommand;
        private Image[,] m_Images;
        private Mesh m_Mesh;
        private int m_DimCameraType, m_DimImageSize;

        /// <summary>
        /// A null mesh throws NullReferenceException; new items start on the animation's begin
        /// frame.
        /// </summary>
        public ImageCacheItem(Mesh mesh, CreatePreviewImageCommand createCommand)
        {
            if (mesh == null)
            {
                throw new NullReferenceException();
            }

            m_Mesh = mesh;
            m_createCommand = createCommand;
            m_IsFrameBeginSelected = true;
            InitImagesArray();
        }
        private void InitImagesArray()
        {
            // The grid is sized by the number of values in each enum, so the indexer only works if
            // those values run from zero with no gaps.
            m_DimCameraType = Enum.GetValues(typeof(CameraViewType)).Length;
            m_DimImageSize = Enum.GetValues(typeof(PreviewImageSizeType)).Length;
            m_Images = new Image[m_DimCameraType, m_DimImageSize];
        }

        /// <summary>
        /// With an animation this gives StartFrame while the begin flag is set and EndFrame
        /// otherwise; without an animation it gives frame 0.
        /// </summary>
        int CurrentFrame
        {
            get
            {
                if (m_Mesh.Animation != null)
                {
                    if (m_IsFrameBeginSelected == false)
                        return m_Mesh.Animation.EndFrame;
                    else
                        return m_Mesh.Animation.StartFrame;
                }
                return 0;
            }
        }

        public Mesh Mesh
        {
            get
            {
                return m_Mesh;
            }
            set
            {
                if (value == null)
                {
                    throw new NullReferenceException();
                }

                m_Mesh = value;
                ResetImages();
            }
        }

        public void ResetImages()
        {
            for (int camTypeIndex = 0; camTypeIndex < m_DimCameraType; camTypeIndex++)
            {
                for (int imgSizeIndex = 0; imgSizeIndex < m_DimImageSize; imgSizeIndex++)
                {
                    if (m_Images[camTypeIndex, imgSizeIndex] != null)
                    {
                        m_Images[camTypeIndex, imgSizeIndex].Dispose();
                        m_Images[camTypeIndex, imgSizeIndex] = null;
                    }
                }
            }
        }

        public Image this[CameraViewType orientation, PreviewImageSizeType size, Color backColor]
        {
            get
            {
                // A value of 2 maps to row or column 2, and a value outside the grid throws
                // IndexOutOfRangeException.
                int camTypeIndex = (int)orientation;
                int imgSizeIndex = (int)size;

                Image image = m_Images[camTypeIndex, imgSizeIndex];
                if (image == null)
                {
                    // Application resources are never rendered, so null is returned and nothing is
                    // cached.
                    if (!m_Mesh.ResourceFile.IsApplicationResource)
                    {
                        try
                        {
                            CStreamObject stream = GraphicResourceProvider.GetResourceFileStream(m_Mesh.ResourceFile);
                            int sizeInPixel = GraphicResourceProvider.GetSize(size);

                            // The translation is the mesh position negated, so a mesh at (1, 2, 3)
                            // is rendered with (-1, -2, -3).
                            Vector trans = new Vector();
                            trans.X = -m_Mesh.Position.X;
                            trans.Y = -m_Mesh.Position.Y;
                            trans.Z = -m_Mesh.Position.Z;

                            // Width and height are both the size from GetSize, which makes the
                            // image square, and the final true is passed as showCross.
                            image = m_createCommand(stream, trans, m_Mesh.Rotation, sizeInPixel, sizeInPixel,
                                CurrentFrame, m_Mesh.Scale, (EnumSMCameraPosition)orientation, backColor, true);
                        }
                        catch (Exception ex)
                        {
                            // On failure the error is reported and image stays null, so a null is
                            // stored and the next request tries again.
                            ex.ReportError();
                        }

                        m_Images[camTypeIndex, imgSizeIndex] = image;
                    }
                }

                return image;
            }
        }
        public bool FrameBeginSelected
        {
            set
            {
                m_IsFrameBeginSelected = value;
            }
            get
            {
                return m_IsFrameBeginSelected;
            }
        }
        /// <summary>
        /// Both properties share one flag, so setting FrameEndSelected to true has the same effect
        /// as setting FrameBeginSelected to false.
        /// </summary>
        public bool FrameEndSelected
        {
            set
            {
                m_IsFrameBeginSelected = !value;
            }
            get
            {
                return !m_IsFrameBeginSelected;
            }
        }

    }
}
