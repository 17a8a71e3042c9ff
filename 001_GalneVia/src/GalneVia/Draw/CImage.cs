/*
 * Draws picture objects, either raster images or metafiles, into the object's box. The image is
 * loaded on first use and cached under the object's "Image" memory property. Loading tries a
 * "Buffer" byte array first, then the FileName attribute of the object's data, then that name
 * inside the document's folder. A Transparent property can make a colour transparent in raster
 * images. UpdateObject can reshape the box so its height follows the image's aspect ratio. The
 * file kind is decided from the object's data text alone.
 */
using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using SelvaNex.AceView;
using GalneVia.Util;


namespace GalneVia.Draw
{
	/// <summary>
	/// Summary description for CImage.
	/// </summary>
	internal class CImage
	{
		private Document m_document;

		public CImage(Document document)
		{
			m_document = document;
		}

		/// <summary>
		/// Metafiles are drawn through CMetafile record by record, and raster images directly. An
		/// image that cannot be found draws nothing.
		/// </summary>
		public void DrawImage(Graphics g, CObject obj, int device)
		{
			float	x, y, w, h;
			x = (float)obj.X;
			y = (float)obj.Y;
			w = (float)obj.W;
			h = (float)obj.H;

			if (IsMetafile(obj))
			{
				Metafile metafile;
				metafile = (Metafile)GetObjectImage(obj);
				if (metafile != null)
				{
					CMetafile.Draw(g, metafile, x, y, w, h);
				}
			}
			else
			{
				Image image;
				image = (Image)GetObjectImage(obj);
				if (image != null)
				{
					g.DrawImage(image, x, y, w, h);
				}
			}

		}

		public void UpdateObjectProperties(CObject obj)
		{
			UpdateObjectImage(obj);
		}

		public void UpdateObject(CObject obj)
		{
			// Update the width and height based on the image ratio
			bool keepAspectRatio;
			keepAspectRatio = CDrawProperty.GetObjPropertyBoolean(obj, "KeepAspectRatio", m_document.OP.KeepAspectRatio);
			// With KeepAspectRatio off, the box keeps its size.
			if (!keepAspectRatio) return;

			double imageWidth, imageHeight;
			if (IsMetafile(obj))
			{
				Metafile metafile;
				metafile = (Metafile)GetObjectImage(obj);
				if (metafile == null) return;
				imageWidth = metafile.Width;
				imageHeight = metafile.Height;
			}
			else
			{
				Image image;
				image = (Image)GetObjectImage(obj);
				if (image == null) return;
				imageWidth = image.Width;
				imageHeight = image.Height;
			}

			double w, h;
			w = obj.W;
			h = obj.H;
			//w changed, so need to update h
			h = imageHeight * (w / imageWidth);

			obj.W = w;
			obj.H = h;
		}

		/// <summary>
		/// Returns the cached image, or loads it now and caches it when found.
		/// </summary>
		private object GetObjectImage(CObject obj)
		{
			if (!obj.MemPropertyExists("Image"))
			{
				return UpdateObjectImage(obj);
			}
			return (Image)obj.GetMemProperty("Image");
		}

		/// <summary>
		/// Loads the image and applies transparency only to non-metafile images that have a
		/// Transparent property.
		/// </summary>
		private object UpdateObjectImage(CObject obj)
		{
			object image;
			image = GetImage(obj);

			if (image != null && obj.PropertyExists("Transparent") && !IsMetafile(obj))
			{
				string transparentString;
				transparentString = (string)obj.GetProperty("Transparent");

				Image myImage;
				myImage = (Image)image;
				myImage = SetTransparent(myImage, transparentString);
				image = myImage;
			}

			// A picture not found is not cached, so a buffer attached later, as a document load
			// does, is still read.
			if (image != null) obj.SetMemProperty("Image", image);
			return (image);
		}

		/// <summary>
		/// A string containing "RGB" is parsed as a colour. Otherwise a true value takes the colour
		/// of the top-left pixel. Anything else returns the bitmap unchanged.
		/// </summary>
		private Image SetTransparent(Image image, string transparent)
		{
			Bitmap bmp;

			bmp = (Bitmap)image;

			Color color;
			color = System.Drawing.Color.Empty;
			if (Generic.Util.CString.Contain(transparent, "RGB"))
			{
				color = CDrawProperty.RGBStringToColor(transparent);
			}
			else if (Generic.Util.CString.ToBool(transparent))
			{
				color = Generic.Util.CBitmap.GetPixel(bmp, 0, 0);
			}
 
			if (color == System.Drawing.Color.Empty)
				return bmp;

			return (Generic.Util.CBitmap.MakeTransparentBitmap(bmp, color));

		}

		private object GetImage(CObject obj)
		{
			if (IsMetafile(obj)) return GetImageMetafile(obj);
			return GetImageBitmap(obj);
		}

		private Image GetImageBitmap(CObject obj)
		{
			Image image;

			// return existing image
			if (obj.MemPropertyExists("Buffer"))
			{
				byte[] memory;
				MemoryStream memStream;

				memory = (byte[])obj.GetMemProperty("Buffer");
				memStream = new MemoryStream(memory);
				image = new Bitmap(memStream);
				return image;
			}

			// Load the Image from the FileStream.
			string fileName;
			fileName = CStringUtil.GetAttribValue(obj.Data, "FileName");
			if (File.Exists(fileName))
			{
				// The whole file is read into memory first, so the Bitmap is built from a stream
				// rather than from the path.
				image = new Bitmap(new MemoryStream(File.ReadAllBytes(fileName)));
				return image;

			}

			// Try the same path as the document
			string tmpName;
			// The document's FileName is normalised to backslashes and cut by RevGetPartBefore.
			// The result serves as the folder for a relative picture name.
			tmpName = (string)m_document.GetProperty("FileName");
			tmpName = Generic.Util.CString.ReplaceString(tmpName, @"/", @"\");
			tmpName = Generic.Util.CString.RevGetPartBefore(tmpName, @"\");
			fileName = tmpName + @"\" + fileName;
			if (File.Exists(fileName))
			{
				image = new Bitmap(new MemoryStream(File.ReadAllBytes(fileName)));
				return image;

			}

			return null;
		}

		/// <summary>
		/// The object is treated as a metafile when its lowercased data text contains ".emf" or
		/// ".wmf" anywhere.
		/// </summary>
		public bool IsMetafile(CObject obj)
		{
			string tmp;
			tmp = obj.Data.ToLower();
			return (Generic.Util.CString.Contain(tmp, ".emf") || Generic.Util.CString.Contain(tmp, ".wmf"));
		}

		// Metafile has to be handled separately
		private Metafile GetImageMetafile(CObject obj)
		{
			Metafile image;

			// return existing image
			if (obj.MemPropertyExists("Buffer"))
			{
				byte[] memory;
				MemoryStream memStream;

				memory = (byte[])obj.GetMemProperty("Buffer");
				memStream = new MemoryStream(memory);
				image = new Metafile(memStream);
				return image;
			}

			// Load the Image from the FileStream.
			string fileName;
			fileName = CStringUtil.GetAttribValue(obj.Data, "FileName");
			if (File.Exists(fileName))
			{
				// Unlike the bitmap path, metafiles are opened directly from the file name.
				image = new Metafile(fileName);
				return image;
			}

			// Try the same path as the document
			string tmpName;
			tmpName = (string)m_document.GetProperty("FileName");
			tmpName = Generic.Util.CString.ReplaceString(tmpName, @"/", @"\");
			tmpName = Generic.Util.CString.RevGetPartBefore(tmpName, @"\");
			fileName = tmpName + @"\" + fileName;
			if (File.Exists(fileName))
			{
				image = new Metafile(fileName);
				return image;

			}

			return null;			
		}


	}
}
