
    <script type="text/javascript">
        // Each build step is a full postback: each load after a step shows the running state.

        function StartUpgrade() {
            ShowUpgradeRunning();
            __doPostBack('UpgradeButton', '');
        }

        function NextUpgradeStep() {
            var buildNo = UpgradeBuildNo();
            ShowUpgradeRunning();
            AddUpgradeProgress('Upgraded to Build ' + buildNo + '.');
            if (UpgradeStepValid()) __doPostBack('UpgradeButton', '');
            else ShowUpgradeStatus('The upgrade stopped at Build ' + buildNo + '.', false);
        }

        function UpgradeBuildNo() {
            return document.getElementById('<%= UpgradeBuildNo.ClientID %>').value;
        }

        function AddUpgradeProgress(line) {
            var progress = document.getElementById('<%= UpgradeProgress.ClientID %>');
            progress.value += line + '\n';
            progress.scrollTop = progress.scrollHeight;
        }

        function ShowUpgradeRunning() {
            document.getElementById('BeginUpgradeButton').style.display = 'none';
            ShowUpgradeStatus('Upgrade in progress, please wait...', true);
        }

        function UpgradeComplete(oldBuildNo) {
            var progress = document.getElementById('<%= UpgradeProgress.ClientID %>');
            var message = 'The upgrade from Build ' + oldBuildNo + ' is complete.';
            document.getElementById('BeginUpgradeButton').style.display = 'none';
            ShowUpgradeStatus(message, false);
            document.getElementById('PopUpMessage').innerHTML = message;
            progress.value += message + '\n';
            progress.scrollTop = progress.scrollHeight;
        }

        function UpgradeStepValid() {
            return document.getElementById('<%= UpgradeValid.ClientID %>').value == 'OK';
        }

        function ShowUpgradeStatus(text, running) {
            document.getElementById('loadingImage1').style.display = running ? 'inline' : 'none';
            document.getElementById('StatusLabel').innerHTML = 'Status:&nbsp;' + text;
        }
    </script>
