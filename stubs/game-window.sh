#!/bin/sh
# Stand-in for the game's window: an xmessage window given the class MHFCLASS of the
# System.ini named as $1, then brought in front. Prints the window id.
xmessage -name game -geometry 640x400+100+50 "game window" >/dev/null &
w=$(xdotool search --sync --classname game | tail -1)
xdotool set_window --class "$(sed -n 's/^MHFCLASS=//p' "$1" | tr -d '\r')" "$w"
# With no window manager the overlay stays above this window only if it starts after it.
sleep 3
xdotool windowfocus "$w"
echo "$w"
