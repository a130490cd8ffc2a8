# GifCapture under Mono on Linux. See README.md.
CONFIG ?= Debug
TESTS := tests/GifCapture.Tests
APP_DIR := GifCapture/src/bin/$(CONFIG)/net48

.PHONY: build test run

# Builds the three parts, the stand-ins in stubs/ and the tests.
build:
	dotnet build $(TESTS) -c $(CONFIG) -nologo -v q

# Runs every test on the X display in $$DISPLAY, with a HOME and TMPDIR of their own, so the
# licence gate sees a first start and opens in trial.
test: build
	runner="$$(dotnet msbuild $(TESTS) -nologo -getProperty:XunitConsole48Path)"; \
	home="$$(mktemp -d)"; tmp="$$(mktemp -d)"; \
	HOME="$$home" TMPDIR="$$tmp" mono "$$runner" $(TESTS)/bin/$(CONFIG)/net48/GifCapture.Tests.dll -noshadow -parallel none $(XUNIT_ARGS)

# Starts GifCapture on the X display in $$DISPLAY; ARGS=-minimumform starts it in the tray.
run:
	dotnet build GifCapture/src -c $(CONFIG) -nologo -v q
	cd $(APP_DIR) && mono GifCapture.exe $(ARGS)
