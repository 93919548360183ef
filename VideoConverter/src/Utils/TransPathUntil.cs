/*
 * Builds paths under the configured output folder and picks file names that do not clash.
 * CreatUserRoleFilePath calls CreateFileDirectoryIfNeed, which starts from GetRootFolder, so every
 * path lands inside VideoConverterConfig.ValueBase.OutputFolder and the folder is created before
 * the path is returned. ConfigDifferentFileName checks a name against the GIF clip names of the
 * loaded media files, while ConfigNoExitFileName checks it against files already on disk in the
 * output folder.
 */
using System.Collections.Generic;
using System.Linq;

namespace VideoConverter.Utils
{
public class TransPathUntil
{
    /// <summary>
    /// The directory is created even when fileName is null or empty; only after that is an empty
    /// string returned instead of a path.
    /// </summary>
    public static string CreatUserRoleFilePath(string fileName, string directoryName = "", bool isAPPName = false)
    {
        var folder = CreateFileDirectoryIfNeed(directoryName, isAPPName);
        if (string.IsNullOrEmpty(fileName))
        {
            return "";
        }

        return System.IO.Path.Combine(folder, fileName);
    }
    public static string CreateFileDirectoryIfNeed(string directoryName, bool isAPPName = false)
    {
        var folder = GetRootFolder(isAPPName);
        if (!string.IsNullOrEmpty(directoryName))
        {
            folder = System.IO.Path.Combine(folder, directoryName);
        }

        if (!System.IO.Directory.Exists(folder))
            System.IO.Directory.CreateDirectory(folder);

        return folder;
    }

    public static string GetRootFolder(bool isAPPName = false)
    {
        var folder = VideoConverterConfig.ValueBase.OutputFolder;
        return folder;
    }

    public static string ConfigDifferentFileName(string fileName, System.Collections.ObjectModel.ObservableCollection<VideoConverter.Model.MediaFileModel> list)
    {
        List<string> fileNames = new List<string>();
        foreach (var file in list)
        {
            var exiName = file.GifFormatInfo.FileName;
            fileNames.Add(exiName);
        }

        if (fileNames.Contains(fileName))
        {
            // On a clash, the new name is the part of the last list entry before its first
            // underscore plus the list count plus one; e.g. names clip_1 and clip_2 with an
            // incoming clip_2 give clip_3.
            var lastOne = fileNames.Last();
            var sggg = lastOne.Split('_').First();
            fileName = $"{sggg}_{fileNames.Count + 1}";
        }

        return fileName;
    }

    public static string ConfigNoExitFileName(string fileName)
    {
        var outPutPath = VideoConverterConfig.ValueBase.OutputFolder;
        if (System.IO.Directory.Exists(outPutPath))
        {
            var fileNames = System.IO.Directory.GetFiles(outPutPath);
            foreach (var file in fileNames)
            {
                // The match is an exact string comparison between the combined path and each
                // listed file, so it depends on identical folder spelling and letter case.
                if (System.IO.Path.Combine(outPutPath, fileName).Equals(file))
                {
                    var newFilePath = System.IO.Path.Combine(outPutPath, fileName);
                    int i = 1;
                    var filenme1 = System.IO.Path.GetFileNameWithoutExtension(fileName);
                    var attach = System.IO.Path.GetExtension(fileName);
                    // Appends _1, _2 and so on before the extension until no such file exists;
                    // e.g. if a.mp4 and a_1.mp4 both exist, the result is a_2.mp4.
                    while (System.IO.File.Exists(newFilePath))
                    {
                        fileName = $"{filenme1}_{i}{attach}";
                        newFilePath = System.IO.Path.Combine(outPutPath, fileName);
                        i++;
                    }

                    return fileName;
                }
            }

            return fileName;
        }

        return fileName;
    }
}
}
