@ECHO OFF
REM Stand-in for the PLM link tool (an outside Windows batch of the PLM system, not rebuilt): it exports the
REM product revisions listed in TC_Input.txt beside it with the export tool stand-in of this folder.
"%~dp0TC_MMS_Download.exe" -source_dir="%~dp0PLM" -out_file_dir="%~dp0" -inp_file="%~dp0TC_Input.txt"
