# Builds the tip reader and the ad library, runs their tests and starts the reader (README.md).
PORT = 8765
XUNIT = mono $(HOME)/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe
# Without a display, the forms run under Xvfb on a 320x480 screen.
ON_SCREEN = $(if $(DISPLAY),,xvfb-run -a -s "-screen 0 320x480x24")
# The stand-in ad server of stubs/ runs on 127.0.0.1 beside the command, and stops with it.
WITH_AD_SERVER = python3 stubs/adserver.py $(PORT) & server=$$!; trap "kill $$server" EXIT; sleep 1;

.PHONY: build test start

build:
	dotnet build 001_part/tests/PartTests.vbproj
	dotnet build 002_App/tests/GarlaVik.WM.Tests.csproj

test: build
	$(WITH_AD_SERVER) \
	$(ON_SCREEN) $(XUNIT) 001_part/tests/bin/Debug/net48/PartTests.dll -parallel none -noshadow && \
	$(ON_SCREEN) $(XUNIT) 002_App/tests/bin/Debug/net48/GarlaVik.WM.Tests.dll -parallel none -noshadow

start:
	dotnet build 001_part/src/part.vbproj
	$(WITH_AD_SERVER) cd 001_part/src/bin/Debug/net48 && $(ON_SCREEN) mono part.exe
