/*
 * Runs audio extraction over the checked media files as one batch. StartTransAll gates on a
 * selection check, then TransAll refuses to start while any file is converting, collects checked
 * idle files while recording uses for non-VIP users, starts one AudioConvertTask per file in
 * parallel and waits for all of them. It then counts files left in ConvertFail and shows a
 * completion dialog that differs for VIP and non-VIP accounts.
 */
using Torlavex.AppBase;
using MelreTix;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Threading.Tasks;
using VideoConverter.Enums;
using VideoConverter.Help;
using VideoConverter.Language;
using VideoConverter.Model;
using VideoConverter.Mvvm;
using VideoConverter.View;
using VideoConverterConfig;

namespace VideoConverter.ViewModel
{
    public class VideoExtractViewModel : BaseConverViewModel
    {
        public VideoExtractViewModel()
        {
            ConvertType = ConvertType.AudioToExtract;

            DefaultFormatItem = GetDefaultFormat();

            StartTransAllCommand = new RelayCommand(StartTransAll);
        }

        /// <summary>
        /// Extraction starts only when CalculateIsContainSele returns true; because TransAll is
        /// async void, this returns as soon as TransAll first awaits.
        /// </summary>
        public void StartTransAll()
        {
            if (this.CalculateIsContainSele())
            {
                this.TransAll();
            }
        }

        public async void TransAll()
        {
            try
            {
                // Refuses a new batch while any file is still in the Converting state.
                if (MediaFiles.ToList().FirstOrDefault(x => x.ConvertState == ConvertState.Converting) != null)
                {
                    ToastHelper.ShowMessage(LanguageHelper.GetValue("PleaseWaitWhileExtracting"));
                    return;
                }

                List<MediaFileModel> transList = new List<MediaFileModel>();
                foreach (var converSetingModel in MediaFiles)
                {
                    // For non-VIP users every file in MediaFiles, checked or not, passes this
                    // check: while UseThe is below 3 a use is recorded, otherwise the upgrade
                    // dialog is shown and the loop stops, leaving transList with whatever files
                    // were collected before it.
                    if (!AppManager.Current.Account.User.IsVip)
                    {
                        if (ValueBase.UseThe < 3)
                        {
                            ValueBase.SetNumberUses();
                        }
                        else
                        {
                            TrialLimitView trialLimitView = new TrialLimitView(LanguageHelper.GetValue("Message9"), () =>
                            {
                                PayHelp.Instance.OpenBuyVipPage("音频转换-开通vip");
                            });
                            trialLimitView.ShowDialog();
                            break;
                        }
                    }

                    if (converSetingModel.IsChecked)
                    {
                        if (converSetingModel.ConvertState != ConvertState.Converting)
                        {
                            transList.Add(converSetingModel);
                        }
                    }
                }
                if (transList.Count > 0)
                {
                    List<Task> tasks = new List<Task>();
                    foreach (var converSetingModel in transList)
                    {
                        // All tasks are started before any is awaited, so the files run
                        // concurrently.
                        tasks.Add(AudioConvertTask(converSetingModel));
                    }
                    await Task.WhenAll(tasks);

                    // This count reads each file's ConvertState only after WhenAll has finished,
                    // so every task has completed.
                    int errorCount = 0;
                    foreach (var converSetingModel in transList)
                    {
                        if (converSetingModel.ConvertState == ConvertState.ConvertFail)
                        {
                            errorCount++;
                        }
                    }

                    // Example for VIP: 3 files with 1 failure gives errorCount 1, so the message
                    // is "1" followed by the FailedFileConversion text and the dialog offers to
                    // open DefaultExportPath; if all 3 fail or the folder is missing, no dialog
                    // appears.
                    if (AppManager.Current.Account.User.IsVip)
                    {
                        string msg = errorCount == 0 ? LanguageHelper.GetValue("BeenSuccessfully") : $"{errorCount}{LanguageHelper.GetValue("FailedFileConversion")}";
                        if (errorCount != transList.Count)
                        {
                            if (Directory.Exists(this.DefaultExportPath))
                            {
                                SuccessTipView successTipView = new SuccessTipView(LanguageHelper.GetValue("ConversionCompleted"), msg, () =>
                                {
                                    System.Diagnostics.Process.Start(this.DefaultExportPath);
                                });
                                successTipView.ShowDialog();
                                return;
                            }
                        }
                    }
                    else
                    {
                        // Non-VIP users get the Message6 prompt with its upgrade tag whenever at
                        // least one file did not fail; if every file failed, nothing is shown.
                        if (errorCount != transList.Count)
                        {
                            string msg = LanguageHelper.GetValue("Message6");
                            string suffix = "音频提取-开通vip";
                            ShowTransFinishTrip(msg, suffix, null);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                ToastHelper.ShowMessage(ex.Message);
            }
        }
    }
}
