#!/usr/bin/env bash
# Stand-in for the Winamp plugin: what it does when playback ends. It connects to Poweroff on
# 127.0.0.1:13000, sends "Winampfinishedplayback" and closes the connection.
exec 3<>/dev/tcp/127.0.0.1/13000
printf Winampfinishedplayback >&3
exec 3>&-
