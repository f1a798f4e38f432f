Namespace My.Resources

    Partial Friend Class DirectPlanning_2

        '''<summary>
        '''  Looks up a localized string similar to Deviationscomments.
        '''</summary>
        Friend Shared ReadOnly Property __1272() As String
            Get
                Return ResourceManager.GetString("_#1272", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Disable comments for package .
        '''</summary>
        Friend Shared ReadOnly Property __1273() As String
            Get
                Return ResourceManager.GetString("_#1273", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Enable comments for deviations.
        '''</summary>
        Friend Shared ReadOnly Property __1274() As String
            Get
                Return ResourceManager.GetString("_#1274", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Disable comments for deviation .
        '''</summary>
        Friend Shared ReadOnly Property __1275() As String
            Get
                Return ResourceManager.GetString("_#1275", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Set bottleneck.
        '''</summary>
        Friend Shared ReadOnly Property __1276() As String
            Get
                Return ResourceManager.GetString("_#1276", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to This package will be set as bottleneck  Are you sure?.
        '''</summary>
        Friend Shared ReadOnly Property __1277() As String
            Get
                Return ResourceManager.GetString("_#1277", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Reset report.
        '''</summary>
        Friend Shared ReadOnly Property __1278() As String
            Get
                Return ResourceManager.GetString("_#1278", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Reset status report.
        '''</summary>
        Friend Shared ReadOnly Property __1279() As String
            Get
                Return ResourceManager.GetString("_#1279", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Do you really want to reset the report for the selected package?.
        '''</summary>
        Friend Shared ReadOnly Property __1280() As String
            Get
                Return ResourceManager.GetString("_#1280", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to State.
        '''</summary>
        Friend Shared ReadOnly Property __1281() As String
            Get
                Return ResourceManager.GetString("_#1281", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Reset status report and State.
        '''</summary>
        Friend Shared ReadOnly Property __1282() As String
            Get
                Return ResourceManager.GetString("_#1282", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Set comments for unplanned jobs.
        '''</summary>
        Friend Shared ReadOnly Property __1283() As String
            Get
                Return ResourceManager.GetString("_#1283", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to This option is not allowed for bottleneck packages.
        '''</summary>
        Friend Shared ReadOnly Property __1284() As String
            Get
                Return ResourceManager.GetString("_#1284", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Accept dates.
        '''</summary>
        Friend Shared ReadOnly Property __1285() As String
            Get
                Return ResourceManager.GetString("_#1285", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The suggested dates of milestones of steps will be accepted. .
        '''</summary>
        Friend Shared ReadOnly Property __1286() As String
            Get
                Return ResourceManager.GetString("_#1286", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Disable comments with reason reactandsno.
        '''</summary>
        Friend Shared ReadOnly Property __1287() As String
            Get
                Return ResourceManager.GetString("_#1287", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Add comments for {0} deviations.
        '''</summary>
        Friend Shared ReadOnly Property __1288() As String
            Get
                Return ResourceManager.GetString("_#1288", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Remove deviation comments.
        '''</summary>
        Friend Shared ReadOnly Property __1289() As String
            Get
                Return ResourceManager.GetString("_#1289", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Deviations for comments removed.
        '''</summary>
        Friend Shared ReadOnly Property __1290() As String
            Get
                Return ResourceManager.GetString("_#1290", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Accept mfg orders.
        '''</summary>
        Friend Shared ReadOnly Property __1291() As String
            Get
                Return ResourceManager.GetString("_#1291", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The suggestions for all mfg.orders are accepted.
        '''</summary>
        Friend Shared ReadOnly Property __1292() As String
            Get
                Return ResourceManager.GetString("_#1292", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Set automatic continuous planning.
        '''</summary>
        Friend Shared ReadOnly Property __1293() As String
            Get
                Return ResourceManager.GetString("_#1293", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Disable automatic continuous planning.
        '''</summary>
        Friend Shared ReadOnly Property __1294() As String
            Get
                Return ResourceManager.GetString("_#1294", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Set automatic continuous planning deactivated.
        '''</summary>
        Friend Shared ReadOnly Property __1295() As String
            Get
                Return ResourceManager.GetString("_#1295", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Disable automatic continuous planning deactivated.
        '''</summary>
        Friend Shared ReadOnly Property __1296() As String
            Get
                Return ResourceManager.GetString("_#1296", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Are you sure you want to deactivate automatic continuous planning?.
        '''</summary>
        Friend Shared ReadOnly Property __1297() As String
            Get
                Return ResourceManager.GetString("_#1297", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Set deactivated.
        '''</summary>
        Friend Shared ReadOnly Property __1298() As String
            Get
                Return ResourceManager.GetString("_#1298", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Disable deactivated.
        '''</summary>
        Friend Shared ReadOnly Property __1299() As String
            Get
                Return ResourceManager.GetString("_#1299", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The status report of the selected package {0} is set on deactivate.
        '''</summary>
        Friend Shared ReadOnly Property __1300() As String
            Get
                Return ResourceManager.GetString("_#1300", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The selected packages are set on deactivated.
        '''</summary>
        Friend Shared ReadOnly Property __1301() As String
            Get
                Return ResourceManager.GetString("_#1301", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Release package for alternative planning.
        '''</summary>
        Friend Shared ReadOnly Property __1302() As String
            Get
                Return ResourceManager.GetString("_#1302", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Package is released for alternative planning.
        '''</summary>
        Friend Shared ReadOnly Property __1303() As String
            Get
                Return ResourceManager.GetString("_#1303", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Cancel rework.
        '''</summary>
        Friend Shared ReadOnly Property __1304() As String
            Get
                Return ResourceManager.GetString("_#1304", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Set accepted dates.
        '''</summary>
        Friend Shared ReadOnly Property __1305() As String
            Get
                Return ResourceManager.GetString("_#1305", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Disable accepted dates.
        '''</summary>
        Friend Shared ReadOnly Property __1306() As String
            Get
                Return ResourceManager.GetString("_#1306", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Set unfixed.
        '''</summary>
        Friend Shared ReadOnly Property __1307() As String
            Get
                Return ResourceManager.GetString("_#1307", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Execute SRM.
        '''</summary>
        Friend Shared ReadOnly Property __1308() As String
            Get
                Return ResourceManager.GetString("_#1308", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The SRM is executed for all packages in fixed area.
        '''</summary>
        Friend Shared ReadOnly Property __1309() As String
            Get
                Return ResourceManager.GetString("_#1309", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Add comments for {0} unplanned jobs.
        '''</summary>
        Friend Shared ReadOnly Property __1310() As String
            Get
                Return ResourceManager.GetString("_#1310", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to No package selected.
        '''</summary>
        Friend Shared ReadOnly Property __1311() As String
            Get
                Return ResourceManager.GetString("_#1311", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to At least one level need to be selected.
        '''</summary>
        Friend Shared ReadOnly Property __1312() As String
            Get
                Return ResourceManager.GetString("_#1312", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Delete whole planboard.
        '''</summary>
        Friend Shared ReadOnly Property __1313() As String
            Get
                Return ResourceManager.GetString("_#1313", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Wait until delete planboard is finished.
        '''</summary>
        Friend Shared ReadOnly Property __1314() As String
            Get
                Return ResourceManager.GetString("_#1314", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Abort.
        '''</summary>
        Friend Shared ReadOnly Property __1315() As String
            Get
                Return ResourceManager.GetString("_#1315", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Execute scheduling manager.
        '''</summary>
        Friend Shared ReadOnly Property __1316() As String
            Get
                Return ResourceManager.GetString("_#1316", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Wait until scheduling manager is finished.
        '''</summary>
        Friend Shared ReadOnly Property __1317() As String
            Get
                Return ResourceManager.GetString("_#1317", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Show deviation comments.
        '''</summary>
        Friend Shared ReadOnly Property __1318() As String
            Get
                Return ResourceManager.GetString("_#1318", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Continuous planning.
        '''</summary>
        Friend Shared ReadOnly Property __1319() As String
            Get
                Return ResourceManager.GetString("_#1319", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Continuous planning is stopped.
        '''</summary>
        Friend Shared ReadOnly Property __1320() As String
            Get
                Return ResourceManager.GetString("_#1320", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Stop continuous planning.
        '''</summary>
        Friend Shared ReadOnly Property __1321() As String
            Get
                Return ResourceManager.GetString("_#1321", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Deactivate new scanning of deviations.
        '''</summary>
        Friend Shared ReadOnly Property __1322() As String
            Get
                Return ResourceManager.GetString("_#1322", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Are you sure you want to deactivate new scanning of deviations ? .
        '''</summary>
        Friend Shared ReadOnly Property __1323() As String
            Get
                Return ResourceManager.GetString("_#1323", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Activate deactivate new scanning of deviations.
        '''</summary>
        Friend Shared ReadOnly Property __1324() As String
            Get
                Return ResourceManager.GetString("_#1324", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to New scanning of deviations is activated.
        '''</summary>
        Friend Shared ReadOnly Property __1325() As String
            Get
                Return ResourceManager.GetString("_#1325", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Plan unplanned jobs.
        '''</summary>
        Friend Shared ReadOnly Property __1326() As String
            Get
                Return ResourceManager.GetString("_#1326", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Repair deviations.
        '''</summary>
        Friend Shared ReadOnly Property __1327() As String
            Get
                Return ResourceManager.GetString("_#1327", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Volume for deviationscomments.
        '''</summary>
        Friend Shared ReadOnly Property __1328() As String
            Get
                Return ResourceManager.GetString("_#1328", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The end of this package is determinated by its successor..
        '''</summary>
        Friend Shared ReadOnly Property __1329() As String
            Get
                Return ResourceManager.GetString("_#1329", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Too many unplanned jobs to run automatic planning.
        '''</summary>
        Friend Shared ReadOnly Property __1330() As String
            Get
                Return ResourceManager.GetString("_#1330", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Early start.
        '''</summary>
        Friend Shared ReadOnly Property __1331() As String
            Get
                Return ResourceManager.GetString("_#1331", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Bottleneck will be before actual time.
        '''</summary>
        Friend Shared ReadOnly Property __1332() As String
            Get
                Return ResourceManager.GetString("_#1332", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Lengthened.
        '''</summary>
        Friend Shared ReadOnly Property __1333() As String
            Get
                Return ResourceManager.GetString("_#1333", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Expand bottleneck by 5% and set fixed.
        '''</summary>
        Friend Shared ReadOnly Property __1334() As String
            Get
                Return ResourceManager.GetString("_#1334", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Expand bottleneck by 5% and set fixed.
        '''</summary>
        Friend Shared ReadOnly Property __1335() As String
            Get
                Return ResourceManager.GetString("_#1335", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Bottleneck changed in editing area.
        '''</summary>
        Friend Shared ReadOnly Property __1336() As String
            Get
                Return ResourceManager.GetString("_#1336", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Old duration.
        '''</summary>
        Friend Shared ReadOnly Property __1337() As String
            Get
                Return ResourceManager.GetString("_#1337", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Shortener.
        '''</summary>
        Friend Shared ReadOnly Property __1338() As String
            Get
                Return ResourceManager.GetString("_#1338", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Late  Delay.
        '''</summary>
        Friend Shared ReadOnly Property __1339() As String
            Get
                Return ResourceManager.GetString("_#1339", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Changed resources.
        '''</summary>
        Friend Shared ReadOnly Property __1340() As String
            Get
                Return ResourceManager.GetString("_#1340", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Reducing bottleneck by 5% and set fixed.
        '''</summary>
        Friend Shared ReadOnly Property __1341() As String
            Get
                Return ResourceManager.GetString("_#1341", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Reducing bottleneck by 5% and set fixed.
        '''</summary>
        Friend Shared ReadOnly Property __1342() As String
            Get
                Return ResourceManager.GetString("_#1342", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Free.
        '''</summary>
        Friend Shared ReadOnly Property __1343() As String
            Get
                Return ResourceManager.GetString("_#1343", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Fix fixed.
        '''</summary>
        Friend Shared ReadOnly Property __1344() As String
            Get
                Return ResourceManager.GetString("_#1344", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Reducing bottleneck by 50% and set fixed.
        '''</summary>
        Friend Shared ReadOnly Property __1345() As String
            Get
                Return ResourceManager.GetString("_#1345", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Reducing bottleneck by 50% and set fixed.
        '''</summary>
        Friend Shared ReadOnly Property __1346() As String
            Get
                Return ResourceManager.GetString("_#1346", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Expand the duration of your operation by {0} percent .
        '''</summary>
        Friend Shared ReadOnly Property __1347() As String
            Get
                Return ResourceManager.GetString("_#1347", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Mofification of bottleneck.
        '''</summary>
        Friend Shared ReadOnly Property __1348() As String
            Get
                Return ResourceManager.GetString("_#1348", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Increasing bottleneck by 50% and set fixed.
        '''</summary>
        Friend Shared ReadOnly Property __1349() As String
            Get
                Return ResourceManager.GetString("_#1349", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Increasing bottleneck by 50% and set fixed.
        '''</summary>
        Friend Shared ReadOnly Property __1350() As String
            Get
                Return ResourceManager.GetString("_#1350", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Changed capacity.
        '''</summary>
        Friend Shared ReadOnly Property __1351() As String
            Get
                Return ResourceManager.GetString("_#1351", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The bottleneck can be managed by lengthening the duration in this time span. Increasing of number of employee {0} is not (enough) for successful replanning of disposition problems. 
        '''Increasing the number of employees {1}.
        '''</summary>
        Friend Shared ReadOnly Property __1352() As String
            Get
                Return ResourceManager.GetString("_#1352", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Increasing the number of employees and set fixed.
        '''</summary>
        Friend Shared ReadOnly Property __1353() As String
            Get
                Return ResourceManager.GetString("_#1353", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Change the duration of the selected operations. When preaching the suggested duration  .
        '''</summary>
        Friend Shared ReadOnly Property __1354() As String
            Get
                Return ResourceManager.GetString("_#1354", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Repare deviation.
        '''</summary>
        Friend Shared ReadOnly Property __1355() As String
            Get
                Return ResourceManager.GetString("_#1355", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Too many deviations to run automatic repair will be run in background dialog.
        '''</summary>
        Friend Shared ReadOnly Property __1356() As String
            Get
                Return ResourceManager.GetString("_#1356", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Repair suggestions.
        '''</summary>
        Friend Shared ReadOnly Property __1357() As String
            Get
                Return ResourceManager.GetString("_#1357", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Are you sure you want to cancel this dialog and therefore stop repair suggestions?.
        '''</summary>
        Friend Shared ReadOnly Property __1358() As String
            Get
                Return ResourceManager.GetString("_#1358", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Repair dialog.
        '''</summary>
        Friend Shared ReadOnly Property __1359() As String
            Get
                Return ResourceManager.GetString("_#1359", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Schedule unplanned jobs.
        '''</summary>
        Friend Shared ReadOnly Property __1360() As String
            Get
                Return ResourceManager.GetString("_#1360", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to No suggested date for unplanned jobs .
        '''</summary>
        Friend Shared ReadOnly Property __1361() As String
            Get
                Return ResourceManager.GetString("_#1361", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Scheduling unplanned jobs is stopped.
        '''</summary>
        Friend Shared ReadOnly Property __1362() As String
            Get
                Return ResourceManager.GetString("_#1362", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Stop planning.
        '''</summary>
        Friend Shared ReadOnly Property __1363() As String
            Get
                Return ResourceManager.GetString("_#1363", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Transfer planning data Error in assembly: {0}.
        '''</summary>
        Friend Shared ReadOnly Property __1364() As String
            Get
                Return ResourceManager.GetString("_#1364", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to This planning data transfer to the database failed. 
        '''Please check Your data and try again to transfer it by selecting the affected orders and holding down the CTRL-button while pressing the &quot;Confirm&quot;-button or disable the commitment of the proposed dates..
        '''</summary>
        Friend Shared ReadOnly Property __1365() As String
            Get
                Return ResourceManager.GetString("_#1365", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to All processings completed. Schedule will be displayed.
        '''</summary>
        Friend Shared ReadOnly Property __1366() As String
            Get
                Return ResourceManager.GetString("_#1366", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Planning data recorded in database. Action is completed.
        '''</summary>
        Friend Shared ReadOnly Property __1367() As String
            Get
                Return ResourceManager.GetString("_#1367", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Background processing.
        '''</summary>
        Friend Shared ReadOnly Property __1368() As String
            Get
                Return ResourceManager.GetString("_#1368", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Background Processing abort Result processing ok..
        '''</summary>
        Friend Shared ReadOnly Property __1369() As String
            Get
                Return ResourceManager.GetString("_#1369", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Background processing completed.
        '''</summary>
        Friend Shared ReadOnly Property __1370() As String
            Get
                Return ResourceManager.GetString("_#1370", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Background processing completed result processing ok.
        '''</summary>
        Friend Shared ReadOnly Property __1371() As String
            Get
                Return ResourceManager.GetString("_#1371", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Background processing completed with error result processing ok.
        '''</summary>
        Friend Shared ReadOnly Property __1372() As String
            Get
                Return ResourceManager.GetString("_#1372", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Setting of comments.
        '''</summary>
        Friend Shared ReadOnly Property __1373() As String
            Get
                Return ResourceManager.GetString("_#1373", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Please wait until comments are set to the selected data.
        '''</summary>
        Friend Shared ReadOnly Property __1374() As String
            Get
                Return ResourceManager.GetString("_#1374", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Comments are added for deviations.
        '''</summary>
        Friend Shared ReadOnly Property __1375() As String
            Get
                Return ResourceManager.GetString("_#1375", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Comments are removed for deviations.
        '''</summary>
        Friend Shared ReadOnly Property __1376() As String
            Get
                Return ResourceManager.GetString("_#1376", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Setting of comments.
        '''</summary>
        Friend Shared ReadOnly Property __1377() As String
            Get
                Return ResourceManager.GetString("_#1377", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Cancel rework.
        '''</summary>
        Friend Shared ReadOnly Property __1378() As String
            Get
                Return ResourceManager.GetString("_#1378", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Comments for deviations set.
        '''</summary>
        Friend Shared ReadOnly Property __1379() As String
            Get
                Return ResourceManager.GetString("_#1379", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The proposed dates are set.
        '''</summary>
        Friend Shared ReadOnly Property __1380() As String
            Get
                Return ResourceManager.GetString("_#1380", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Working Please wait..
        '''</summary>
        Friend Shared ReadOnly Property __1381() As String
            Get
                Return ResourceManager.GetString("_#1381", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Please selct &apos;Online&apos;-Radiobutton for the selected mfg. orders..
        '''</summary>
        Friend Shared ReadOnly Property __1382() As String
            Get
                Return ResourceManager.GetString("_#1382", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The action is aborted and can&apos;t be started by user. . Discontinue planning (Set total accepted).
        '''</summary>
        Friend Shared ReadOnly Property __1383() As String
            Get
                Return ResourceManager.GetString("_#1383", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to This planning function is currently not running and can&apos;t be stopped manually..
        '''</summary>
        Friend Shared ReadOnly Property __1384() As String
            Get
                Return ResourceManager.GetString("_#1384", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Stop Scheduling turn off automatic running.
        '''</summary>
        Friend Shared ReadOnly Property __1385() As String
            Get
                Return ResourceManager.GetString("_#1385", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to This planning function and automatic planning is currently not running and can&apos;t be stopped manually..
        '''</summary>
        Friend Shared ReadOnly Property __1386() As String
            Get
                Return ResourceManager.GetString("_#1386", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to New scanning of deviations.
        '''</summary>
        Friend Shared ReadOnly Property __1387() As String
            Get
                Return ResourceManager.GetString("_#1387", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to This planning function is currently  not running and can&apos;t be activated..
        '''</summary>
        Friend Shared ReadOnly Property __1388() As String
            Get
                Return ResourceManager.GetString("_#1388", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Repair deviations automatically.
        '''</summary>
        Friend Shared ReadOnly Property __1389() As String
            Get
                Return ResourceManager.GetString("_#1389", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to This planning function is currently  not running and can&apos;t be activated manually.
        '''</summary>
        Friend Shared ReadOnly Property __1390() As String
            Get
                Return ResourceManager.GetString("_#1390", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Schedule unplanned jobs.
        '''</summary>
        Friend Shared ReadOnly Property __1391() As String
            Get
                Return ResourceManager.GetString("_#1391", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1392() As String
            Get
                Return ResourceManager.GetString("_#1392", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1393() As String
            Get
                Return ResourceManager.GetString("_#1393", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1394() As String
            Get
                Return ResourceManager.GetString("_#1394", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1395() As String
            Get
                Return ResourceManager.GetString("_#1395", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1396() As String
            Get
                Return ResourceManager.GetString("_#1396", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1397() As String
            Get
                Return ResourceManager.GetString("_#1397", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1398() As String
            Get
                Return ResourceManager.GetString("_#1398", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1399() As String
            Get
                Return ResourceManager.GetString("_#1399", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1400() As String
            Get
                Return ResourceManager.GetString("_#1400", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1401() As String
            Get
                Return ResourceManager.GetString("_#1401", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1402() As String
            Get
                Return ResourceManager.GetString("_#1402", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1403() As String
            Get
                Return ResourceManager.GetString("_#1403", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1404() As String
            Get
                Return ResourceManager.GetString("_#1404", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1405() As String
            Get
                Return ResourceManager.GetString("_#1405", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1406() As String
            Get
                Return ResourceManager.GetString("_#1406", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1407() As String
            Get
                Return ResourceManager.GetString("_#1407", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1408() As String
            Get
                Return ResourceManager.GetString("_#1408", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1409() As String
            Get
                Return ResourceManager.GetString("_#1409", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1410() As String
            Get
                Return ResourceManager.GetString("_#1410", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1411() As String
            Get
                Return ResourceManager.GetString("_#1411", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1412() As String
            Get
                Return ResourceManager.GetString("_#1412", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1413() As String
            Get
                Return ResourceManager.GetString("_#1413", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1414() As String
            Get
                Return ResourceManager.GetString("_#1414", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1415() As String
            Get
                Return ResourceManager.GetString("_#1415", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1416() As String
            Get
                Return ResourceManager.GetString("_#1416", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1417() As String
            Get
                Return ResourceManager.GetString("_#1417", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1418() As String
            Get
                Return ResourceManager.GetString("_#1418", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1419() As String
            Get
                Return ResourceManager.GetString("_#1419", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1420() As String
            Get
                Return ResourceManager.GetString("_#1420", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1421() As String
            Get
                Return ResourceManager.GetString("_#1421", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1422() As String
            Get
                Return ResourceManager.GetString("_#1422", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1423() As String
            Get
                Return ResourceManager.GetString("_#1423", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1424() As String
            Get
                Return ResourceManager.GetString("_#1424", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1425() As String
            Get
                Return ResourceManager.GetString("_#1425", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1426() As String
            Get
                Return ResourceManager.GetString("_#1426", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1427() As String
            Get
                Return ResourceManager.GetString("_#1427", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1428() As String
            Get
                Return ResourceManager.GetString("_#1428", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1429() As String
            Get
                Return ResourceManager.GetString("_#1429", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1430() As String
            Get
                Return ResourceManager.GetString("_#1430", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1431() As String
            Get
                Return ResourceManager.GetString("_#1431", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1432() As String
            Get
                Return ResourceManager.GetString("_#1432", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1433() As String
            Get
                Return ResourceManager.GetString("_#1433", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1434() As String
            Get
                Return ResourceManager.GetString("_#1434", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1435() As String
            Get
                Return ResourceManager.GetString("_#1435", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1436() As String
            Get
                Return ResourceManager.GetString("_#1436", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1437() As String
            Get
                Return ResourceManager.GetString("_#1437", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1438() As String
            Get
                Return ResourceManager.GetString("_#1438", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1439() As String
            Get
                Return ResourceManager.GetString("_#1439", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1440() As String
            Get
                Return ResourceManager.GetString("_#1440", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1441() As String
            Get
                Return ResourceManager.GetString("_#1441", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1442() As String
            Get
                Return ResourceManager.GetString("_#1442", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1443() As String
            Get
                Return ResourceManager.GetString("_#1443", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1444() As String
            Get
                Return ResourceManager.GetString("_#1444", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1445() As String
            Get
                Return ResourceManager.GetString("_#1445", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1446() As String
            Get
                Return ResourceManager.GetString("_#1446", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1447() As String
            Get
                Return ResourceManager.GetString("_#1447", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1448() As String
            Get
                Return ResourceManager.GetString("_#1448", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1449() As String
            Get
                Return ResourceManager.GetString("_#1449", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1450() As String
            Get
                Return ResourceManager.GetString("_#1450", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1451() As String
            Get
                Return ResourceManager.GetString("_#1451", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1452() As String
            Get
                Return ResourceManager.GetString("_#1452", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1453() As String
            Get
                Return ResourceManager.GetString("_#1453", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1454() As String
            Get
                Return ResourceManager.GetString("_#1454", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1455() As String
            Get
                Return ResourceManager.GetString("_#1455", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1456() As String
            Get
                Return ResourceManager.GetString("_#1456", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1457() As String
            Get
                Return ResourceManager.GetString("_#1457", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1458() As String
            Get
                Return ResourceManager.GetString("_#1458", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1459() As String
            Get
                Return ResourceManager.GetString("_#1459", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1460() As String
            Get
                Return ResourceManager.GetString("_#1460", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1461() As String
            Get
                Return ResourceManager.GetString("_#1461", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1462() As String
            Get
                Return ResourceManager.GetString("_#1462", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1463() As String
            Get
                Return ResourceManager.GetString("_#1463", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1464() As String
            Get
                Return ResourceManager.GetString("_#1464", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1465() As String
            Get
                Return ResourceManager.GetString("_#1465", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1466() As String
            Get
                Return ResourceManager.GetString("_#1466", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1467() As String
            Get
                Return ResourceManager.GetString("_#1467", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1468() As String
            Get
                Return ResourceManager.GetString("_#1468", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1469() As String
            Get
                Return ResourceManager.GetString("_#1469", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1470() As String
            Get
                Return ResourceManager.GetString("_#1470", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1471() As String
            Get
                Return ResourceManager.GetString("_#1471", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1472() As String
            Get
                Return ResourceManager.GetString("_#1472", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1473() As String
            Get
                Return ResourceManager.GetString("_#1473", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1474() As String
            Get
                Return ResourceManager.GetString("_#1474", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1475() As String
            Get
                Return ResourceManager.GetString("_#1475", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1476() As String
            Get
                Return ResourceManager.GetString("_#1476", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1477() As String
            Get
                Return ResourceManager.GetString("_#1477", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1478() As String
            Get
                Return ResourceManager.GetString("_#1478", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1479() As String
            Get
                Return ResourceManager.GetString("_#1479", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1480() As String
            Get
                Return ResourceManager.GetString("_#1480", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1481() As String
            Get
                Return ResourceManager.GetString("_#1481", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1482() As String
            Get
                Return ResourceManager.GetString("_#1482", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1483() As String
            Get
                Return ResourceManager.GetString("_#1483", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1484() As String
            Get
                Return ResourceManager.GetString("_#1484", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1485() As String
            Get
                Return ResourceManager.GetString("_#1485", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1486() As String
            Get
                Return ResourceManager.GetString("_#1486", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1487() As String
            Get
                Return ResourceManager.GetString("_#1487", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1488() As String
            Get
                Return ResourceManager.GetString("_#1488", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1489() As String
            Get
                Return ResourceManager.GetString("_#1489", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1490() As String
            Get
                Return ResourceManager.GetString("_#1490", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1491() As String
            Get
                Return ResourceManager.GetString("_#1491", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1492() As String
            Get
                Return ResourceManager.GetString("_#1492", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1493() As String
            Get
                Return ResourceManager.GetString("_#1493", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1494() As String
            Get
                Return ResourceManager.GetString("_#1494", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1495() As String
            Get
                Return ResourceManager.GetString("_#1495", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1496() As String
            Get
                Return ResourceManager.GetString("_#1496", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1497() As String
            Get
                Return ResourceManager.GetString("_#1497", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1498() As String
            Get
                Return ResourceManager.GetString("_#1498", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1499() As String
            Get
                Return ResourceManager.GetString("_#1499", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1500() As String
            Get
                Return ResourceManager.GetString("_#1500", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1501() As String
            Get
                Return ResourceManager.GetString("_#1501", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1502() As String
            Get
                Return ResourceManager.GetString("_#1502", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1503() As String
            Get
                Return ResourceManager.GetString("_#1503", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1504() As String
            Get
                Return ResourceManager.GetString("_#1504", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1505() As String
            Get
                Return ResourceManager.GetString("_#1505", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1506() As String
            Get
                Return ResourceManager.GetString("_#1506", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1507() As String
            Get
                Return ResourceManager.GetString("_#1507", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1508() As String
            Get
                Return ResourceManager.GetString("_#1508", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1509() As String
            Get
                Return ResourceManager.GetString("_#1509", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1510() As String
            Get
                Return ResourceManager.GetString("_#1510", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1511() As String
            Get
                Return ResourceManager.GetString("_#1511", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1512() As String
            Get
                Return ResourceManager.GetString("_#1512", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1513() As String
            Get
                Return ResourceManager.GetString("_#1513", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1514() As String
            Get
                Return ResourceManager.GetString("_#1514", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1515() As String
            Get
                Return ResourceManager.GetString("_#1515", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1516() As String
            Get
                Return ResourceManager.GetString("_#1516", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1517() As String
            Get
                Return ResourceManager.GetString("_#1517", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1518() As String
            Get
                Return ResourceManager.GetString("_#1518", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1519() As String
            Get
                Return ResourceManager.GetString("_#1519", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1520() As String
            Get
                Return ResourceManager.GetString("_#1520", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1521() As String
            Get
                Return ResourceManager.GetString("_#1521", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1522() As String
            Get
                Return ResourceManager.GetString("_#1522", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1523() As String
            Get
                Return ResourceManager.GetString("_#1523", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1524() As String
            Get
                Return ResourceManager.GetString("_#1524", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1525() As String
            Get
                Return ResourceManager.GetString("_#1525", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1526() As String
            Get
                Return ResourceManager.GetString("_#1526", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1527() As String
            Get
                Return ResourceManager.GetString("_#1527", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1528() As String
            Get
                Return ResourceManager.GetString("_#1528", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1529() As String
            Get
                Return ResourceManager.GetString("_#1529", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1530() As String
            Get
                Return ResourceManager.GetString("_#1530", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1531() As String
            Get
                Return ResourceManager.GetString("_#1531", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1532() As String
            Get
                Return ResourceManager.GetString("_#1532", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1533() As String
            Get
                Return ResourceManager.GetString("_#1533", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1534() As String
            Get
                Return ResourceManager.GetString("_#1534", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1535() As String
            Get
                Return ResourceManager.GetString("_#1535", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1536() As String
            Get
                Return ResourceManager.GetString("_#1536", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1537() As String
            Get
                Return ResourceManager.GetString("_#1537", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1538() As String
            Get
                Return ResourceManager.GetString("_#1538", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1539() As String
            Get
                Return ResourceManager.GetString("_#1539", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1540() As String
            Get
                Return ResourceManager.GetString("_#1540", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1541() As String
            Get
                Return ResourceManager.GetString("_#1541", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1542() As String
            Get
                Return ResourceManager.GetString("_#1542", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1543() As String
            Get
                Return ResourceManager.GetString("_#1543", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1544() As String
            Get
                Return ResourceManager.GetString("_#1544", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1545() As String
            Get
                Return ResourceManager.GetString("_#1545", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1546() As String
            Get
                Return ResourceManager.GetString("_#1546", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1547() As String
            Get
                Return ResourceManager.GetString("_#1547", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1548() As String
            Get
                Return ResourceManager.GetString("_#1548", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1549() As String
            Get
                Return ResourceManager.GetString("_#1549", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1550() As String
            Get
                Return ResourceManager.GetString("_#1550", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1551() As String
            Get
                Return ResourceManager.GetString("_#1551", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1552() As String
            Get
                Return ResourceManager.GetString("_#1552", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1553() As String
            Get
                Return ResourceManager.GetString("_#1553", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1554() As String
            Get
                Return ResourceManager.GetString("_#1554", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1555() As String
            Get
                Return ResourceManager.GetString("_#1555", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1556() As String
            Get
                Return ResourceManager.GetString("_#1556", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1557() As String
            Get
                Return ResourceManager.GetString("_#1557", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1558() As String
            Get
                Return ResourceManager.GetString("_#1558", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1559() As String
            Get
                Return ResourceManager.GetString("_#1559", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1560() As String
            Get
                Return ResourceManager.GetString("_#1560", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1561() As String
            Get
                Return ResourceManager.GetString("_#1561", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1562() As String
            Get
                Return ResourceManager.GetString("_#1562", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1563() As String
            Get
                Return ResourceManager.GetString("_#1563", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1564() As String
            Get
                Return ResourceManager.GetString("_#1564", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1565() As String
            Get
                Return ResourceManager.GetString("_#1565", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1566() As String
            Get
                Return ResourceManager.GetString("_#1566", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1567() As String
            Get
                Return ResourceManager.GetString("_#1567", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1568() As String
            Get
                Return ResourceManager.GetString("_#1568", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1569() As String
            Get
                Return ResourceManager.GetString("_#1569", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1570() As String
            Get
                Return ResourceManager.GetString("_#1570", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1571() As String
            Get
                Return ResourceManager.GetString("_#1571", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1572() As String
            Get
                Return ResourceManager.GetString("_#1572", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1573() As String
            Get
                Return ResourceManager.GetString("_#1573", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1574() As String
            Get
                Return ResourceManager.GetString("_#1574", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1575() As String
            Get
                Return ResourceManager.GetString("_#1575", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1576() As String
            Get
                Return ResourceManager.GetString("_#1576", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1577() As String
            Get
                Return ResourceManager.GetString("_#1577", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1578() As String
            Get
                Return ResourceManager.GetString("_#1578", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1579() As String
            Get
                Return ResourceManager.GetString("_#1579", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1580() As String
            Get
                Return ResourceManager.GetString("_#1580", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1581() As String
            Get
                Return ResourceManager.GetString("_#1581", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1582() As String
            Get
                Return ResourceManager.GetString("_#1582", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1583() As String
            Get
                Return ResourceManager.GetString("_#1583", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1584() As String
            Get
                Return ResourceManager.GetString("_#1584", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1585() As String
            Get
                Return ResourceManager.GetString("_#1585", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1586() As String
            Get
                Return ResourceManager.GetString("_#1586", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1587() As String
            Get
                Return ResourceManager.GetString("_#1587", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1588() As String
            Get
                Return ResourceManager.GetString("_#1588", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1589() As String
            Get
                Return ResourceManager.GetString("_#1589", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1590() As String
            Get
                Return ResourceManager.GetString("_#1590", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1591() As String
            Get
                Return ResourceManager.GetString("_#1591", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
